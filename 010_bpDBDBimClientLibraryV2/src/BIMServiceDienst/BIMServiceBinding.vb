' Holds the XML data contracts that BIM service replies are read into. There are several result
' classes, each with a Messages array of BIMAPIMessage items, and most also carry one payload such
' as a key string, a GUI address or a tree of LOI element descriptions. XmlSerializer fills them
' through the public setters, in the element sequence fixed by each Order value. It uses the
' XmlInclude entries on BIMAPIMessage to pick the information, warning or error subtype. Each
' setter stores its value and then raises PropertyChanged with the property's name, so bound views
' see every assignment.
Option Strict On
Option Explicit On

Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BIMServiceDienst
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Partial Public Class BIMGetCurrentBIMKeyResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Messages returned with the reply. The type is the abstract BIMAPIMessage, so each entry
        ''' is a concrete information, warning or error object chosen from the element's xsi:type
        ''' during deserialization. It stays Nothing when the reply has no Messages element, so
        ''' callers must test for Nothing before looping.
        ''' </summary>
        Private messagesField() As BIMAPIMessage
        
        ''' <summary>
        ''' Key string from the reply, kept exactly as received, with no validation or trimming
        ''' here.
        ''' </summary>
        Private bIMKeyField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>  _
        Public Property Messages() As BIMAPIMessage()
            Get
                ' Returns the stored array itself rather than a copy, so edits to its items are
                ' visible to every holder and raise no event.
                Return Me.messagesField
            End Get
            Set
                ' The field is written before the event is raised, so a handler reading Messages
                ' inside PropertyChanged already sees the new array. The event fires even when the
                ' same array is assigned again.
                Me.messagesField = value
                ' The name string must match the property name exactly, because binding clients
                ' compare it with the property they watch. Renaming the property without changing
                ' this literal silently stops updates.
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
        
        ''' <summary>
        ''' Raised by every setter of this class after its field changes. No handler is required,
        ''' and with none attached, raising does nothing.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Shared notification path for every setter in this class. It takes the
        ''' PropertyChangedEvent delegate that Visual Basic declares behind the PropertyChanged
        ''' event and invokes it with this object as sender.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copying the delegate to a local first means a handler removed on another thread
            ' between the test and the call cannot leave a Nothing reference to invoke.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' Skips raising when nobody has subscribed, since calling a Nothing delegate would
            ' throw.
            If (Not (propertyChanged) Is Nothing) Then
                ' A new PropertyChangedEventArgs is created for each call and carries only the
                ' name, so handlers must read the new value back from the sender.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BIMAPIInformation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BIMAPIWarning)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BIMAPIError)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Partial Public MustInherit Class BIMAPIMessage
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' BIMAPIMessage is MustInherit, so it is never created directly; these fields are
        ''' inherited by each XmlInclude subtype. No range check is made on Code, so any Integer the
        ''' reply carries is stored as is.
        ''' </summary>
        Private codeField As Integer
        
        Private messageField As String
        
        ''' <summary>
        ''' Message and Value are separate strings, written in the order Code, Message, Value to
        ''' match the Order values below.
        ''' </summary>
        Private valueField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Code() As Integer
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
                ' Raised after the field update, so derived message objects report changes to
                ' these inherited properties through this base event.
                Me.RaisePropertyChanged("Code")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
                Me.RaisePropertyChanged("Message")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Derived classes cannot raise a base class event directly in Visual Basic. The protected
        ''' RaisePropertyChanged below is their route to it.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Partial Public Class LOIFeatureDescription
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A System.Guid is a value type, so this id is never Nothing, and callers cannot use
        ''' Nothing to detect a missing id.
        ''' </summary>
        Private featureIdField As System.Guid
        
        ''' <summary>
        ''' Display caption for the feature. LOIElementDescription keeps its own, separately stored
        ''' Caption.
        ''' </summary>
        Private captionField As String
        
        ''' <summary>
        ''' Unit text for the feature, stored as received. It may be Nothing when the reply omits
        ''' it.
        ''' </summary>
        Private unitField As String
        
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
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Caption() As String
            Get
                Return Me.captionField
            End Get
            Set
                Me.captionField = value
                Me.RaisePropertyChanged("Caption")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Unit() As String
            Get
                Return Me.unitField
            End Get
            Set
                Me.unitField = value
                Me.RaisePropertyChanged("Unit")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Partial Public Class LOIElementDescription
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private elementIdField As System.Guid
        
        Private captionField As String
        
        ''' <summary>
        ''' Child elements of the same type, which makes LOIElementDescription a recursive tree.
        ''' Code that walks it must recurse through Children and stop where Children is Nothing or
        ''' empty.
        ''' </summary>
        Private childrenField() As LOIElementDescription
        
        ''' <summary>
        ''' Features attached to this element only. The features of child elements sit in their own
        ''' Features arrays.
        ''' </summary>
        Private featuresField() As LOIFeatureDescription
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property ElementId() As System.Guid
            Get
                Return Me.elementIdField
            End Get
            Set
                ' Assigning a Guid copies the value, unlike the array properties, so later changes
                ' to the caller's variable do not reach this object.
                Me.elementIdField = value
                Me.RaisePropertyChanged("ElementId")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Caption() As String
            Get
                Return Me.captionField
            End Get
            Set
                Me.captionField = value
                Me.RaisePropertyChanged("Caption")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=2)>  _
        Public Property Children() As LOIElementDescription()
            Get
                Return Me.childrenField
            End Get
            Set
                ' Replacing the whole array raises Children, but changing an item inside it raises
                ' nothing, since only this setter notifies.
                Me.childrenField = value
                Me.RaisePropertyChanged("Children")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=3)>  _
        Public Property Features() As LOIFeatureDescription()
            Get
                Return Me.featuresField
            End Get
            Set
                ' As with Children, only replacing the whole array notifies. Features keep the
                ' order in which they were read.
                Me.featuresField = value
                Me.RaisePropertyChanged("Features")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Partial Public Class BIMGetLOIDetailsResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private messagesField() As BIMAPIMessage
        
        ''' <summary>
        ''' Root of the LOI element tree: one LOIElementDescription whose Children hold the rest of
        ''' the hierarchy.
        ''' </summary>
        Private lOIDetailsField As LOIElementDescription
        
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
        Public Property LOIDetails() As LOIElementDescription
            Get
                Return Me.lOIDetailsField
            End Get
            Set
                ' Replacing the root raises LOIDetails on this object only. Edits deeper in the
                ' tree notify on the nested LOIElementDescription objects instead.
                Me.lOIDetailsField = value
                Me.RaisePropertyChanged("LOIDetails")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Partial Public Class BIMPresetGuiLOIKeyResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private messagesField() As BIMAPIMessage
        
        ''' <summary>
        ''' GUI address from the reply, kept as a plain String. No parsing or Uri validation happens
        ''' in this class.
        ''' </summary>
        Private guiUrlField As String
        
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
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Partial Public Class BIMGetCurrentLOIKeyResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private messagesField() As BIMAPIMessage
        
        ''' <summary>
        ''' LOI key text from the reply, stored without checks, like BIMKey in
        ''' BIMGetCurrentBIMKeyResult.
        ''' </summary>
        Private lOIKeyField As String
        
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
        Public Property LOIKey() As String
            Get
                Return Me.lOIKeyField
            End Get
            Set
                Me.lOIKeyField = value
                Me.RaisePropertyChanged("LOIKey")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>  _
    Partial Public Class BIMEndSessionResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The only field in this result. Here the messages are the whole reported outcome, since
        ''' there is no payload to inspect.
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
                Me.RaisePropertyChanged("Messages")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same helper as in the other classes. Each class declares its own copy because each
        ''' inherits directly from Object and shares no common base.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
