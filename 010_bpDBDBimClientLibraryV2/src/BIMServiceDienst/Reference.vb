' Defines the XML data contracts for the BIM service. Result objects pair a Messages array with
' one payload, DINSPECFeatureSet forms a recursive tree of typed feature values, and abstract
' bases stand in for price parts, text items and properties. Every class keeps each value in a
' private backing field, and its public property is mapped by XmlSerializer attributes. Order
' fixes the sequence of elements, and XmlInclude on a base class registers the subtypes the
' serializer may meet in its place. Each setter stores the value and then raises PropertyChanged
' with the property's name. No class validates or copies its input; arrays and objects are held by
' reference.
Namespace BIMServiceDienst
    
    ''' <summary>
    ''' XmlInclude registers BIMPresetGuiLOIHomeResult, so an instance of that type can be written
    ''' or read wherever this type is declared. The XmlType namespace sets the qualified names that
    ''' are written and expected, so changing it changes which incoming elements bind.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(BIMPresetGuiLOIHomeResult))>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMPresetGuiHomeResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backing array for Messages; it stays Nothing until assigned, because the class never
        ''' creates an array itself.
        ''' </summary>
        Private messagesField() As BIMAPIMessage
        
        ''' <summary>
        ''' Held as a plain string; nothing here checks its form before it is stored or serialized.
        ''' </summary>
        Private guiUrlField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Messages() As BIMAPIMessage()
            Get
                ' Returns the stored array itself, so changing its elements bypasses the setter
                ' and raises no PropertyChanged.
                Return Me.messagesField
            End Get
            Set
                Me.messagesField = value
                ' Raised after the store, so handlers that read Messages see the new array. It
                ' fires even when the same array is assigned again, since no equality check is
                ' made.
                Me.RaisePropertyChanged("Messages")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property GuiUrl() As String
            Get
                Return Me.guiUrlField
            End Get
            Set
                Me.guiUrlField = value
                ' The string must match the property name exactly, because listeners look the
                ' property up by this text. Renaming GuiUrl without updating the string leaves
                ' them stale.
                Me.RaisePropertyChanged("GuiUrl")
            End Set
        End Property
        
        ''' <summary>
        ''' Declared in each class that does not derive from another shown contract, so every such
        ''' class owns its own event. Subclasses raise the base's event through
        ''' RaisePropertyChanged.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached, so setters called by
            ' XmlSerializer during deserialization only store the value.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMInitializeGuiResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Messages is the only payload of this result. If the response has no Messages element,
        ''' XmlSerializer leaves this field Nothing rather than an empty array.
        ''' </summary>
        Private messagesField() As BIMAPIMessage
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Messages() As BIMAPIMessage()
            Get
                Return Me.messagesField
            End Get
            Set
                Me.messagesField = value
                ' Same notification pattern as the other results: store first, then announce.
                Me.RaisePropertyChanged("Messages")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMSetDINSPECFeaturesResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private messagesField() As BIMAPIMessage
        
        ''' <summary>
        ''' Written at Order 1, after the Messages wrapper at Order 0, matching the layout of the
        ''' other result classes.
        ''' </summary>
        Private bIMKeyField As String
        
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
                ' Fires for every assignment, including Nothing.
                Me.RaisePropertyChanged("BIMKey")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(DINSPECDomainFeatureValueIdentification))>  _
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(DINSPECNumericFeatureValueIdentification))>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://fdata.de/BIMService/V1")>  _
    Public MustInherit Class DINSPECFeatureValueIdentification
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Guid is a value type and the class has no Specified companion member, so FeatureId is
        ''' written on every serialization whether or not it was set.
        ''' </summary>
        Private featureIdField As System.Guid
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property FeatureId() As System.Guid
            Get
                Return Me.featureIdField
            End Get
            Set
                Me.featureIdField = value
                Me.RaisePropertyChanged("FeatureId")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so the subclasses listed in XmlInclude can report their own properties through
        ''' this base class's event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://fdata.de/BIMService/V1")>  _
    Public Class DINSPECDomainFeatureValueIdentification
        Inherits DINSPECFeatureValueIdentification
        
        ''' <summary>
        ''' Identifies the value by Guid alongside the inherited FeatureId; the numeric subclass
        ''' carries a Decimal in this place instead.
        ''' </summary>
        Private valueIdField As System.Guid
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property ValueId() As System.Guid
            Get
                Return Me.valueIdField
            End Get
            Set
                Me.valueIdField = value
                ' Calls the inherited protected helper, so listeners subscribed to the base type's
                ' PropertyChanged are notified of ValueId too.
                Me.RaisePropertyChanged("ValueId")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://fdata.de/BIMService/V1")>  _
    Public Class DINSPECNumericFeatureValueIdentification
        Inherits DINSPECFeatureValueIdentification
        
        ''' <summary>
        ''' Decimal keeps base-10 digits exactly, so 0.1 plus 0.2 gives 0.3, which Double would not.
        ''' XmlSerializer writes the value as xs:decimal text.
        ''' </summary>
        Private valueField As Decimal
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Value() As Decimal
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Raised even when the new number equals the old one.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://fdata.de/BIMService/V1")>  _
    Public Class DINSPECFeatureSet
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private elementIdField As System.Guid
        
        ''' <summary>
        ''' The array is typed with the abstract base, so each entry is written with an xsi:type
        ''' naming its concrete subclass, and reading picks the subclass from that attribute. A
        ''' subtype not listed in the base's XmlInclude makes serialization throw.
        ''' </summary>
        Private featureValuesField() As DINSPECFeatureValueIdentification
        
        ''' <summary>
        ''' Nested sets of the same type make the feature set a tree that XmlSerializer walks
        ''' recursively. A cycle, where a set contains itself directly or through a child, makes it
        ''' fail with a circular-reference error, so the graph must stay a tree.
        ''' </summary>
        Private featureSetsField() As DINSPECFeatureSet
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property ElementId() As System.Guid
            Get
                Return Me.elementIdField
            End Get
            Set
                Me.elementIdField = value
                Me.RaisePropertyChanged("ElementId")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=1)>  _
        Public Property FeatureValues() As DINSPECFeatureValueIdentification()
            Get
                ' Nothing and an empty array differ in the XML. Nothing omits the FeatureValues
                ' wrapper, while an empty array writes an empty wrapper element.
                Return Me.featureValuesField
            End Get
            Set
                Me.featureValuesField = value
                Me.RaisePropertyChanged("FeatureValues")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=2)>  _
        Public Property FeatureSets() As DINSPECFeatureSet()
            Get
                Return Me.featureSetsField
            End Get
            Set
                Me.featureSetsField = value
                ' Replacing the whole array raises this; editing entries inside it does not.
                Me.RaisePropertyChanged("FeatureSets")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://fdata.de/BIMService/V1")>  _
    Public Class BIMGetDINSPECFeaturesResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private messagesField() As BIMAPIMessage
        
        ''' <summary>
        ''' Root of the returned tree; it is Nothing when the response carries no FeatureSet
        ''' element.
        ''' </summary>
        Private featureSetField As DINSPECFeatureSet
        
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
        Public Property FeatureSet() As DINSPECFeatureSet
            Get
                Return Me.featureSetField
            End Get
            Set
                Me.featureSetField = value
                ' Listeners are told only that the root reference changed, not about edits deeper
                ' in the tree.
                Me.RaisePropertyChanged("FeatureSet")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(BIMPricePartWage))>  _
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(BIMPricePartMaterial))>  _
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(BIMPricePartEquipment))>  _
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(BIMPricePartOther))>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://fdata.de/BIMService/V1")>  _
    Public MustInherit Class BIMPricePart
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The amount is shared by all price-part kinds. The concrete subtype, not a field, tells
        ''' which kind the amount belongs to, so code reading a part must test its runtime type.
        ''' </summary>
        Private valueField As Decimal
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Value() As Decimal
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Decimal default is zero, so an unset part serializes as a zero amount, not as a
                ' missing element.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Used by the derived price-part classes as well, since they inherit this event rather
            ' than declaring their own.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(STLBBreak))>  _
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(STLBSpan))>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://fdata.de/BIMService/V1")>  _
    Public MustInherit Class STLBTextPartItem
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' This base carries no data of its own and never raises the event itself. It exists so
        ''' that one declared type can stand for any of the types listed in XmlInclude.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://fdata.de/BIMService/V1")>  _
    Public Class STLBSpan
        Inherits STLBTextPartItem
        
        ''' <summary>
        ''' Stored as given. XmlSerializer escapes characters such as &lt; and &amp; when writing it
        ''' as element content.
        ''' </summary>
        Private textField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Text() As String
            Get
                Return Me.textField
            End Get
            Set
                Me.textField = value
                ' The only notification in this file raised by an STLBTextPartItem subclass.
                Me.RaisePropertyChanged("Text")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(STLBDomainProperty))>  _
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(STLBNumericProperty))>  _
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(STLBComplementProperty))>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://fdata.de/BIMService/V1")>  _
    Public MustInherit Class STLBProperty
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Id and Idx are separate Integers with no Specified companions, so both are always
        ''' written, even when zero.
        ''' </summary>
        Private idField As Integer
        
        Private idxField As Integer
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                ' Same store-then-notify order as every other setter here.
                Me.RaisePropertyChanged("Id")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Idx() As Integer
            Get
                Return Me.idxField
            End Get
            Set
                Me.idxField = value
                ' Handlers cannot tell a changed Idx from a repeated assignment of the same
                ' number.
                Me.RaisePropertyChanged("Idx")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Shared by the subclasses named in XmlInclude, which report through this base event.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
