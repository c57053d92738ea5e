' Describes a group record and the data nested in it as .NET classes that XmlSerializer maps to
' and from XML elements in one XML namespace. SBOGroup is the outermost type here: it holds scalar
' values, arrays of SBOProperty, SBOTextPartBase and SBOTaxonomy items, and one SBOPrice, which in
' turn holds an SBOUnitPrice. Three abstract bases (SBOProperty, SBOTextPartItem and
' SBOTextPartBase) are resolved to concrete subclasses through their XmlInclude lists, so each
' array item in the XML names its concrete type with an xsi:type attribute. Every class implements
' INotifyPropertyChanged, and each setter stores the value and then raises PropertyChanged with
' the property's name.
Namespace SBOServiceDienst

    ''' <summary>
    ''' Holds one group with its identifying strings, flags, property values, detail text,
    ''' taxonomies and price. Serializable also allows binary serialization, and ComVisible(False)
    ''' keeps the type out of COM type libraries. Nested objects are not watched: an edit inside
    ''' Price or inside any array item raises no event on the group. Only replacing the whole
    ''' reference raises one.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public Class SBOGroup
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private idField As Integer

        Private externalIdField As String

        Private identifierField As String

        Private unitField As String

        ''' <summary>
        ''' Backing array for Properties. Each item is a concrete SBOProperty subclass, picked
        ''' during deserialization from the type named in the XML.
        ''' </summary>
        Private propertiesField() As SBOProperty

        Private briefDescriptionField As String

        ''' <summary>
        ''' Detail text as an ordered sequence of parts. Each part is one of the concrete
        ''' SBOTextPartBase subclasses listed in that base's XmlInclude attributes.
        ''' </summary>
        Private detailDescriptionField() As SBOTextPartBase

        ''' <summary>
        ''' These flags are value types, so they are always written when serializing. A missing
        ''' element on input leaves them False, so an absent flag and an explicit False read back
        ''' the same.
        ''' </summary>
        Private isValidField As Boolean

        Private isCompleteField As Boolean

        Private isLicensedField As Boolean

        Private isRemarkField As Boolean

        Private taxonomiesField() As SBOTaxonomy

        Private priceField As SBOPrice

        ''' <summary>
        ''' Order fixes the sequence of child elements in the XML. Once any member uses Order,
        ''' XmlSerializer requires it on every serialized member, so a new property needs its own
        ''' Order value (13 is the next free one here) or building the serializer fails.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                ' The field is assigned before the event fires, so a handler that reads the
                ' property already sees the new value.
                Me.idField = value
                ' There is no equality check, so assigning the value it already holds still raises
                ' PropertyChanged.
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
                ' The literal must match the property name exactly, because listeners such as data
                ' bindings compare it. Renaming the property means changing this string too.
                Me.RaisePropertyChanged("ExternalId")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Identifier() As String
            Get
                Return Me.identifierField
            End Get
            Set
                Me.identifierField = value
                Me.RaisePropertyChanged("Identifier")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Unit() As String
            Get
                Return Me.unitField
            End Get
            Set
                Me.unitField = value
                Me.RaisePropertyChanged("Unit")
            End Set
        End Property

        ''' <summary>
        ''' XmlArray writes a wrapper element with one child per item, and each child carries
        ''' xsi:type for its concrete class. A Nothing array omits the wrapper, while an empty array
        ''' writes it with no children.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=4)>  _
        Public Property Properties() As SBOProperty()
            Get
                Return Me.propertiesField
            End Get
            Set
                ' Stores the caller's array reference as is. Later changes to its elements
                ' therefore reach this object without any PropertyChanged event.
                Me.propertiesField = value
                Me.RaisePropertyChanged("Properties")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property BriefDescription() As String
            Get
                Return Me.briefDescriptionField
            End Get
            Set
                Me.briefDescriptionField = value
                Me.RaisePropertyChanged("BriefDescription")
            End Set
        End Property

        ''' <summary>
        ''' The element type is the abstract SBOTextPartBase, so reading this array depends on that
        ''' base's XmlInclude list. That list maps each item to SBOStructureTextPart,
        ''' SBOAlphanumericTextPart, SBONumericTextPart or SBOComplementTextPart.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=6)>  _
        Public Property DetailDescription() As SBOTextPartBase()
            Get
                Return Me.detailDescriptionField
            End Get
            Set
                Me.detailDescriptionField = value
                Me.RaisePropertyChanged("DetailDescription")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property IsValid() As Boolean
            Get
                Return Me.isValidField
            End Get
            Set
                Me.isValidField = value
                Me.RaisePropertyChanged("IsValid")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property IsComplete() As Boolean
            Get
                Return Me.isCompleteField
            End Get
            Set
                Me.isCompleteField = value
                Me.RaisePropertyChanged("IsComplete")
            End Set
        End Property

        ''' <summary>
        ''' Independent of SBOPrice.IsLicensed; setting one leaves the other unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property IsLicensed() As Boolean
            Get
                Return Me.isLicensedField
            End Get
            Set
                Me.isLicensedField = value
                Me.RaisePropertyChanged("IsLicensed")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property IsRemark() As Boolean
            Get
                Return Me.isRemarkField
            End Get
            Set
                Me.isRemarkField = value
                Me.RaisePropertyChanged("IsRemark")
            End Set
        End Property

        ''' <summary>
        ''' Each SBOTaxonomy is a Type/Value string pair. Nothing here checks for duplicate Type
        ''' entries or empty values.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=11)>  _
        Public Property Taxonomies() As SBOTaxonomy()
            Get
                Return Me.taxonomiesField
            End Get
            Set
                Me.taxonomiesField = value
                Me.RaisePropertyChanged("Taxonomies")
            End Set
        End Property

        ''' <summary>
        ''' Raises "Price" only when the reference is replaced. Edits to the existing SBOPrice raise
        ''' events on that price object alone.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=12)>  _
        Public Property Price() As SBOPrice
            Get
                Return Me.priceField
            End Get
            Set
                Me.priceField = value
                Me.RaisePropertyChanged("Price")
            End Set
        End Property

        ''' <summary>
        ''' In VB, RaiseEvent is allowed only inside the class that declares the event. Code outside
        ''' this class therefore signals changes through RaisePropertyChanged.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so setters called during
        ''' deserialization, before anyone subscribes, just store their values.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Abstract base for one property value of a group. The XmlInclude list names the three
    ''' concrete kinds so XmlSerializer can handle them wherever SBOProperty is the declared type,
    ''' as in SBOGroup.Properties. A new subclass must be added to this list, or serializing an
    ''' instance of it fails.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBODomainProperty)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBONumericProperty)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOComplementProperty)),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public MustInherit Class SBOProperty
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private idField As Integer

        Private idxField As Integer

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

        ''' <summary>
        ''' Idx is a plain Integer with no range check. A missing element deserializes as 0, the
        ''' same as an explicit 0.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Idx() As Integer
            Get
                Return Me.idxField
            End Get
            Set
                Me.idxField = value
                Me.RaisePropertyChanged("Idx")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected so that SBODomainProperty, SBONumericProperty and SBOComplementProperty can
        ''' raise this base's event from their own setters, which they do.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Concrete property whose value is the integer ValueId. XmlSerializer writes base-class
    ''' members before derived ones, and Order counts restart in each class. The element therefore
    ''' holds Id, Idx, then ValueId.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public Class SBODomainProperty
        Inherits SBOProperty

        Private valueIdField As Integer

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property ValueId() As Integer
            Get
                Return Me.valueIdField
            End Get
            Set
                Me.valueIdField = value
                ' Uses the helper inherited from SBOProperty, since the event can only be raised
                ' inside SBOProperty itself.
                Me.RaisePropertyChanged("ValueId")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Concrete property holding a Decimal. Decimal keeps the digits written in the XML without
    ''' binary rounding: 0.1 stays exactly 0.1, where a Double would not.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public Class SBONumericProperty
        Inherits SBOProperty

        Private numericValueField As Decimal

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property NumericValue() As Decimal
            Get
                Return Me.numericValueField
            End Get
            Set
                Me.numericValueField = value
                Me.RaisePropertyChanged("NumericValue")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Concrete property holding editable text as a sequence of SBOSpan and SBOBreak items plus a
    ''' Type value. After the inherited Id and Idx, the XML order is EditableText, then Type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public Class SBOComplementProperty
        Inherits SBOProperty

        Private editableTextField() As SBOTextPartItem

        Private typeField As SBOComplementPropertyType

        ''' <summary>
        ''' Declared with the abstract SBOTextPartItem as element type, so each child names its
        ''' concrete kind through xsi:type.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property EditableText() As SBOTextPartItem()
            Get
                Return Me.editableTextField
            End Get
            Set
                Me.editableTextField = value
                Me.RaisePropertyChanged("EditableText")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Type() As SBOComplementPropertyType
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
    ''' Abstract base for inline text pieces. SBOBreak carries no data, so only its presence and
    ''' position in an array matter, while SBOSpan carries a string. Every item array in these text
    ''' parts is declared with this base type, so the XmlInclude list here is what lets them
    ''' deserialize.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOBreak)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOSpan)),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public MustInherit Class SBOTextPartItem
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected so that SBOSpan can raise this event for its Text property.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Has no members of its own. An instance contributes only its place in an item sequence and
    ''' serializes as an element with just its xsi:type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public Class SBOBreak
        Inherits SBOTextPartItem
    End Class

    ''' <summary>
    ''' Carries one string. A Nothing Text omits the Text element, while an empty string writes an
    ''' empty element, so the two stay distinguishable in the XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public Class SBOSpan
        Inherits SBOTextPartItem

        Private textField As String

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Text() As String
            Get
                Return Me.textField
            End Get
            Set
                Me.textField = value
                Me.RaisePropertyChanged("Text")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Abstract root of the detail-description parts. Its XmlInclude list names every concrete
    ''' part, including the three that derive through SBOTextPart, because
    ''' SBOGroup.DetailDescription declares its items with this type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOStructureTextPart)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOTextPart)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOAlphanumericTextPart)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBONumericTextPart)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOComplementTextPart)),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public MustInherit Class SBOTextPartBase
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected so that each concrete part can raise this event from its setters.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' The one concrete part without PropertyId and PropertyIndex. It holds a plain item sequence
    ''' of spans and breaks.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public Class SBOStructureTextPart
        Inherits SBOTextPartBase

        Private textField() As SBOTextPartItem

        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Text() As SBOTextPartItem()
            Get
                Return Me.textField
            End Get
            Set
                Me.textField = value
                Me.RaisePropertyChanged("Text")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Abstract middle layer for parts that carry PropertyId and PropertyIndex. Subclasses differ
    ''' in how they split their text. Their XML starts with these two elements, followed by the
    ''' subclass's own elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOAlphanumericTextPart)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBONumericTextPart)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOComplementTextPart)),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public MustInherit Class SBOTextPart
        Inherits SBOTextPartBase

        Private propertyIdField As Integer

        Private propertyIndexField As Integer

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property PropertyId() As Integer
            Get
                Return Me.propertyIdField
            End Get
            Set
                Me.propertyIdField = value
                Me.RaisePropertyChanged("PropertyId")
            End Set
        End Property

        ''' <summary>
        ''' Integer with no range check. A missing element reads back as 0, the same as an explicit
        ''' 0.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property PropertyIndex() As Integer
            Get
                Return Me.propertyIndexField
            End Get
            Set
                Me.propertyIndexField = value
                Me.RaisePropertyChanged("PropertyIndex")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Combines a free item sequence with an integer ValueId. Element order is PropertyId,
    ''' PropertyIndex, Text, ValueId.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public Class SBOAlphanumericTextPart
        Inherits SBOTextPart

        Private textField() As SBOTextPartItem

        Private valueIdField As Integer

        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Text() As SBOTextPartItem()
            Get
                Return Me.textField
            End Get
            Set
                Me.textField = value
                Me.RaisePropertyChanged("Text")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ValueId() As Integer
            Get
                Return Me.valueIdField
            End Get
            Set
                Me.valueIdField = value
                Me.RaisePropertyChanged("ValueId")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Splits its text into Head, EditableText and Tail. Head and Tail are item arrays, while
    ''' EditableText is a single SBOSpan, so the middle portion holds one string and can never
    ''' contain an SBOBreak.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public Class SBONumericTextPart
        Inherits SBOTextPart

        Private headField() As SBOTextPartItem

        Private editableTextField As SBOSpan

        Private tailField() As SBOTextPartItem

        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Head() As SBOTextPartItem()
            Get
                Return Me.headField
            End Get
            Set
                Me.headField = value
                Me.RaisePropertyChanged("Head")
            End Set
        End Property

        ''' <summary>
        ''' Uses XmlElement with the concrete SBOSpan type, so no xsi:type is written. Nothing omits
        ''' the element entirely.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property EditableText() As SBOSpan
            Get
                Return Me.editableTextField
            End Get
            Set
                Me.editableTextField = value
                Me.RaisePropertyChanged("EditableText")
            End Set
        End Property

        <System.Xml.Serialization.XmlArrayAttribute(Order:=2)>  _
        Public Property Tail() As SBOTextPartItem()
            Get
                Return Me.tailField
            End Get
            Set
                Me.tailField = value
                Me.RaisePropertyChanged("Tail")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same Head, EditableText and Tail layout as SBONumericTextPart, except that EditableText is
    ''' an item array here, so that portion may mix spans and breaks.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public Class SBOComplementTextPart
        Inherits SBOTextPart

        Private headField() As SBOTextPartItem

        Private editableTextField() As SBOTextPartItem

        Private tailField() As SBOTextPartItem

        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Head() As SBOTextPartItem()
            Get
                Return Me.headField
            End Get
            Set
                Me.headField = value
                Me.RaisePropertyChanged("Head")
            End Set
        End Property

        ''' <summary>
        ''' Array of abstract items, unlike the single SBOSpan in SBONumericTextPart. Code that
        ''' handles both part kinds must treat this one as a sequence.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=1)>  _
        Public Property EditableText() As SBOTextPartItem()
            Get
                Return Me.editableTextField
            End Get
            Set
                Me.editableTextField = value
                Me.RaisePropertyChanged("EditableText")
            End Set
        End Property

        <System.Xml.Serialization.XmlArrayAttribute(Order:=2)>  _
        Public Property Tail() As SBOTextPartItem()
            Get
                Return Me.tailField
            End Get
            Set
                Me.tailField = value
                Me.RaisePropertyChanged("Tail")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A pair of strings. Nothing here restricts Type or Value, and either may be Nothing, which
    ''' omits its element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public Class SBOTaxonomy
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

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
    ''' Groups the price data: a nested SBOUnitPrice, two region strings, a Decimal TimeValue and a
    ''' separate licence flag. Nothing here listens to the UnitPrice object, so only replacing it
    ''' raises "UnitPrice".
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2"),  _
     System.Runtime.InteropServices.ComVisible(False)>  _
    Public Class SBOPrice
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private unitPriceField As SBOUnitPrice

        Private regionField As String

        Private regionKindField As String

        Private timeValueField As Decimal

        Private isLicensedField As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property UnitPrice() As SBOUnitPrice
            Get
                Return Me.unitPriceField
            End Get
            Set
                Me.unitPriceField = value
                Me.RaisePropertyChanged("UnitPrice")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Region() As String
            Get
                Return Me.regionField
            End Get
            Set
                Me.regionField = value
                Me.RaisePropertyChanged("Region")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property RegionKind() As String
            Get
                Return Me.regionKindField
            End Get
            Set
                Me.regionKindField = value
                Me.RaisePropertyChanged("RegionKind")
            End Set
        End Property

        ''' <summary>
        ''' Decimal keeps the exact digits from the XML. As a value type it is always written, so a
        ''' price whose TimeValue was never set sends 0.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property TimeValue() As Decimal
            Get
                Return Me.timeValueField
            End Get
            Set
                Me.timeValueField = value
                Me.RaisePropertyChanged("TimeValue")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property IsLicensed() As Boolean
            Get
                Return Me.isLicensedField
            End Get
            Set
                Me.isLicensedField = value
                Me.RaisePropertyChanged("IsLicensed")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Same pattern as in the other classes: raised after every setter assignment, whether or
        ''' not the value changed.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
