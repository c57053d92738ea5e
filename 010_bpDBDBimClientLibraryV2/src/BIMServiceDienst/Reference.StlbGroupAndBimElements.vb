' Defines the XML data contracts for the BIM service's STLB groups, work-item pricing, taxonomies
' and element descriptions, which are used both to write requests and to read responses. Every
' class holds its values in private backing fields and exposes them as properties whose setters
' store the value and then raise PropertyChanged with the property's own name, so bound UI or
' observers see each assignment. Results nest from the outside in: a pricing result holds an
' element detail, which holds work items, which in turn hold a group, taxonomies and price parts.
' The Order values on the XML attributes fix the element sequence the serializer writes and
' expects.
Namespace BIMServiceDienst
    
    ''' <summary>
    ''' Serializable and the XML type namespace tie this class to the service schema;
    ''' DebuggerStepThrough makes the debugger step over these simple accessors instead of into
    ''' them.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class STLBDomainProperty
        Inherits STLBProperty
        
        ''' <summary>
        ''' Stays 0 until assigned, because Integer defaults to 0, so a serialized default carries a
        ''' ValueId of 0 rather than omitting the element.
        ''' </summary>
        Private valueIdField As Integer
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property ValueId() As Integer
            Get
                Return Me.valueIdField
            End Get
            Set
                Me.valueIdField = value
                ' Calls the inherited RaisePropertyChanged from STLBProperty; the string must
                ' match the property name exactly, or a binding listening for "ValueId" never
                ' refreshes.
                Me.RaisePropertyChanged("ValueId")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries a single Decimal value on top of the members inherited from STLBProperty.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class STLBNumericProperty
        Inherits STLBProperty
        
        ''' <summary>
        ''' Decimal keeps base-10 values exact, so 0.1 + 0.2 stored here is exactly 0.3 with no
        ''' binary floating-point rounding, and it defaults to 0 when unset.
        ''' </summary>
        Private numericValueField As Decimal
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property NumericValue() As Decimal
            Get
                Return Me.numericValueField
            End Get
            Set
                Me.numericValueField = value
                ' The event fires on every assignment, even when the new value equals the old one,
                ' because the setter does no comparison first.
                Me.RaisePropertyChanged("NumericValue")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Pairs an array of editable text parts with a type value, serialized in that order after the
    ''' inherited members.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class STLBComplementProperty
        Inherits STLBProperty
        
        ''' <summary>
        ''' Left as Nothing until assigned; nothing in this class creates an empty array, so callers
        ''' should test for Nothing before iterating.
        ''' </summary>
        Private editableTextField() As STLBTextPartItem
        
        Private typeField As STLBComplementPropertyType
        
        ''' <summary>
        ''' XmlArray writes a wrapper element named EditableText containing one child per item,
        ''' rather than repeating item elements directly.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property EditableText() As STLBTextPartItem()
            Get
                Return Me.editableTextField
            End Get
            Set
                ' The setter keeps the caller's array reference, so later writes to its elements
                ' change this object without raising PropertyChanged; only replacing the whole
                ' array notifies.
                Me.editableTextField = value
                Me.RaisePropertyChanged("EditableText")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 1 puts Type after EditableText in the XML; reordering these values changes the
        ''' wire format the service expects.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Type() As STLBComplementPropertyType
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
                Me.RaisePropertyChanged("Type")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Groups STLB properties under a numeric id and a catalog name, and is itself referenced from
    ''' each work item through BIMElementWorkItemBase.Group.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class STLBGroup
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private groupIdField As Integer
        
        Private catalogNameField As String
        
        ''' <summary>
        ''' Typed as the base STLBProperty, so the array may hold domain, numeric or complement
        ''' property instances side by side.
        ''' </summary>
        Private propertiesField() As STLBProperty
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property GroupId() As Integer
            Get
                Return Me.groupIdField
            End Get
            Set
                Me.groupIdField = value
                Me.RaisePropertyChanged("GroupId")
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
        
        ''' <summary>
        ''' Order 2 means the Properties wrapper follows GroupId and CatalogName; a Nothing array is
        ''' simply not populated by anything in this class.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=2)>  _
        Public Property Properties() As STLBProperty()
            Get
                Return Me.propertiesField
            End Get
            Set
                Me.propertiesField = value
                Me.RaisePropertyChanged("Properties")
            End Set
        End Property
        
        ''' <summary>
        ''' Declared without custom add or remove handlers, so any number of subscribers attach
        ''' through the ordinary VB event mechanism.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so that property setters here can notify; it builds a fresh
        ''' PropertyChangedEventArgs on each call.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when there are no subscribers, so no null check is needed
            ' before raising.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Cannot be instantiated itself; XmlInclude tells the serializer about
    ''' BIMElementWorkItemPricing so that a pricing item stored where this base type is declared can
    ''' be written and read back as the derived type.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BIMElementWorkItemPricing)),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public MustInherit Class BIMElementWorkItemBase
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private taxonomiesField() As BIMTaxonomy
        
        ''' <summary>
        ''' A single group reference per work item; assigning a group shared with other items shares
        ''' the same object, and changes to its fields raise the group's own event, not this one.
        ''' </summary>
        Private groupField As STLBGroup
        
        Private captionShortField As String
        
        ''' <summary>
        ''' Quantity and QuantityUnit together describe an amount, e.g. 12.5 with unit text of "m2";
        ''' no setter checks for negative or zero values.
        ''' </summary>
        Private quantityField As Decimal
        
        Private quantityUnitField As String
        
        ''' <summary>
        ''' Order 0 makes Taxonomies the first element written for any work item, ahead of Group,
        ''' CaptionShort, Quantity and QuantityUnit.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Taxonomies() As BIMTaxonomy()
            Get
                Return Me.taxonomiesField
            End Get
            Set
                Me.taxonomiesField = value
                Me.RaisePropertyChanged("Taxonomies")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Group() As STLBGroup
            Get
                Return Me.groupField
            End Get
            Set
                Me.groupField = value
                Me.RaisePropertyChanged("Group")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property CaptionShort() As String
            Get
                Return Me.captionShortField
            End Get
            Set
                Me.captionShortField = value
                Me.RaisePropertyChanged("CaptionShort")
            End Set
        End Property
        
        ''' <summary>
        ''' Setting Quantity to 3.75 raises PropertyChanged once with PropertyName "Quantity" and
        ''' sender set to this work item.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Quantity() As Decimal
            Get
                Return Me.quantityField
            End Get
            Set
                Me.quantityField = value
                Me.RaisePropertyChanged("Quantity")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property QuantityUnit() As String
            Get
                Return Me.quantityUnitField
            End Get
            Set
                Me.quantityUnitField = value
                Me.RaisePropertyChanged("QuantityUnit")
            End Set
        End Property
        
        ''' <summary>
        ''' Derived classes do not declare their own event; their setters reach this one through the
        ''' protected RaisePropertyChanged below.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Shared by this class and BIMElementWorkItemPricing, so both raise through the same
        ''' PropertyChanged event on the instance.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' A simple type/value pair of strings, used as an element in the taxonomy arrays of work items
    ''' and of the taxonomies result.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMTaxonomy
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Both strings default to Nothing, and the setters accept Nothing or empty text without
        ''' any check.
        ''' </summary>
        Private typeField As String
        
        Private valueField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Type() As String
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
                Me.RaisePropertyChanged("Type")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Extends the base work item with a time value and an array of price parts, inheriting all
    ''' notification and XML members.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMElementWorkItemPricing
        Inherits BIMElementWorkItemBase
        
        Private timeValueField As Decimal
        
        Private pricePartsField() As BIMPricePart
        
        ''' <summary>
        ''' Order restarts at 0 here because it applies per declaring type; the serializer writes
        ''' the inherited base elements first, then TimeValue and PriceParts.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property TimeValue() As Decimal
            Get
                Return Me.timeValueField
            End Get
            Set
                Me.timeValueField = value
                Me.RaisePropertyChanged("TimeValue")
            End Set
        End Property
        
        ''' <summary>
        ''' Held by reference like the other arrays; replacing the array notifies, while editing
        ''' items in place does not.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=1)>  _
        Public Property PriceParts() As BIMPricePart()
            Get
                Return Me.pricePartsField
            End Get
            Set
                Me.pricePartsField = value
                Me.RaisePropertyChanged("PriceParts")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds a quantity unit and the list of pricing work items for one element, sitting as the
    ''' payload inside the pricing result.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMElementDetailPricing
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' This unit sits on the element detail, separate from the QuantityUnit each work item
        ''' carries through its base class; nothing here keeps the two in step.
        ''' </summary>
        Private quantityUnitField As String
        
        ''' <summary>
        ''' Typed as the concrete pricing class, so items read from XML under this array are pricing
        ''' work items.
        ''' </summary>
        Private workItemsField() As BIMElementWorkItemPricing
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property QuantityUnit() As String
            Get
                Return Me.quantityUnitField
            End Get
            Set
                Me.quantityUnitField = value
                Me.RaisePropertyChanged("QuantityUnit")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayAttribute(Order:=1)>  _
        Public Property WorkItems() As BIMElementWorkItemPricing()
            Get
                Return Me.workItemsField
            End Get
            Set
                Me.workItemsField = value
                Me.RaisePropertyChanged("WorkItems")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Pairs a list of API messages with the element detail payload; Messages comes first in the
    ''' XML by Order 0.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMGetBIMElementWorkItemsPricingResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private messagesField() As BIMAPIMessage
        
        Private elementDetailField As BIMElementDetailPricing
        
        ''' <summary>
        ''' May be Nothing or empty independently of ElementDetail, so callers should test both
        ''' rather than infer one from the other.
        ''' </summary>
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
        
        ''' <summary>
        ''' Order 1 places the detail after the messages wrapper; it stays Nothing if the response
        ''' carries no detail element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ElementDetail() As BIMElementDetailPricing
            Get
                Return Me.elementDetailField
            End Get
            Set
                Me.elementDetailField = value
                Me.RaisePropertyChanged("ElementDetail")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries API messages together with an array of taxonomies, the same two-part
    ''' message-plus-payload shape as the pricing result.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMGetBIMElementTaxonomiesResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private messagesField() As BIMAPIMessage
        
        Private taxonomiesField() As BIMTaxonomy
        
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
        
        ''' <summary>
        ''' Reuses BIMTaxonomy, so the same type/value pairs appear here and on each work item.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=1)>  _
        Public Property Taxonomies() As BIMTaxonomy()
            Get
                Return Me.taxonomiesField
            End Get
            Set
                Me.taxonomiesField = value
                Me.RaisePropertyChanged("Taxonomies")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds a feature caption and its value caption as two plain strings, used as the entries of
    ''' BIMElementDescription.FeatureValues.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMFeatureValueDescription
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private featureCaptionField As String
        
        Private valueCaptionField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property FeatureCaption() As String
            Get
                Return Me.featureCaptionField
            End Get
            Set
                Me.featureCaptionField = value
                Me.RaisePropertyChanged("FeatureCaption")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ValueCaption() As String
            Get
                Return Me.valueCaptionField
            End Get
            Set
                Me.valueCaptionField = value
                Me.RaisePropertyChanged("ValueCaption")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' A recursive description: each element can contain child descriptions of the same type,
    ''' forming a tree that serialization walks depth-first.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMElementDescription
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private captionField As String
        
        Private shortTextField As String
        
        Private featureValuesField() As BIMFeatureValueDescription
        
        ''' <summary>
        ''' Child descriptions of the same type; the structure must stay a tree, because a
        ''' description that contains itself directly or indirectly would make the recursive walk
        ''' never end.
        ''' </summary>
        Private elementDescriptionsField() As BIMElementDescription
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Caption() As String
            Get
                Return Me.captionField
            End Get
            Set
                Me.captionField = value
                Me.RaisePropertyChanged("Caption")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ShortText() As String
            Get
                Return Me.shortTextField
            End Get
            Set
                Me.shortTextField = value
                Me.RaisePropertyChanged("ShortText")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayAttribute(Order:=2)>  _
        Public Property FeatureValues() As BIMFeatureValueDescription()
            Get
                Return Me.featureValuesField
            End Get
            Set
                Me.featureValuesField = value
                Me.RaisePropertyChanged("FeatureValues")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 3 writes children after Caption, ShortText and FeatureValues, so each nested
        ''' description appears as a complete sub-element in turn.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=3)>  _
        Public Property ElementDescriptions() As BIMElementDescription()
            Get
                Return Me.elementDescriptionsField
            End Get
            Set
                Me.elementDescriptionsField = value
                Me.RaisePropertyChanged("ElementDescriptions")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Raised only for this node; a change in a child description fires on the child, not on
        ''' its parent.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
