' Defines the XML-serializable data types for the result of beginning a session: a result holding
' an ordered list of messages and the session, plus the abstract message base that carries a code,
' a text and a value. Both classes raise PropertyChanged from every property setter, so bound
' views see each assignment, including those the XmlSerializer makes while reading a response. The
' Order settings fix the element sequence the serializer writes and expects, and the XmlInclude
' list lets the abstract message type be written and read as its three derived message kinds.
Option Explicit On
Option Strict On
Option Infer On

Imports System.CodeDom.Compiler

Namespace SBOServiceDienst
    <System.SerializableAttribute(),
        System.Runtime.InteropServices.ComVisibleAttribute(False),
        GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),
        System.Diagnostics.DebuggerStepThroughAttribute(),
        System.ComponentModel.DesignerCategoryAttribute("code"),
        System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2")>
    Partial Public Class SBOBeginSessionResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Stays Nothing until assigned; as an XmlArray each item becomes a child element of one
        ''' Messages element, typed by the XmlInclude list on SBOAPIMessage.
        ''' </summary>
        Private messagesField() As SBOAPIMessage

        Private sessionField As SBOSession

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0)>
        Public Property Messages() As SBOAPIMessage()
            Get
                Return Me.messagesField
            End Get
            Set
                Me.messagesField = value
                ' Raised after the store so handlers read the new array; it fires even when the
                ' same reference is assigned again.
                Me.RaisePropertyChanged("Messages")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property Session() As SBOSession
            Get
                Return Me.sessionField
            End Get
            Set
                ' Replacing the session reference raises only "Session"; changes inside the
                ' SBOSession object are not reported here.
                Me.sessionField = value
                Me.RaisePropertyChanged("Session")
            End Set
        End Property

        ''' <summary>
        ''' Visual Basic backs this event with the hidden PropertyChangedEvent field that
        ''' RaisePropertyChanged reads.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copying the delegate to a local first means a handler removed between the check and
            ' the call cannot leave a null to invoke.
            Dim propertyChanged = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class

    <System.SerializableAttribute(),
        System.Runtime.InteropServices.ComVisibleAttribute(False),
        System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOAPIInformation)),
        System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOAPIWarning)),
        System.Xml.Serialization.XmlIncludeAttribute(GetType(SBOAPIError)),
        GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),
        System.Diagnostics.DebuggerStepThroughAttribute(),
        System.ComponentModel.DesignerCategoryAttribute("code"),
        System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/SBOService/V2")>
    Partial Public MustInherit Class SBOAPIMessage
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Integer default 0 is what Code reads when no Code element is set.
        ''' </summary>
        Private codeField As Integer

        Private messageField As String

        Private valueField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property Code() As Integer
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
                Me.RaisePropertyChanged("Code")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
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
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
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

        ''' <summary>
        ''' Same pattern as in SBOBeginSessionResult: the name passed must match the property name,
        ''' or bindings listening for it will not refresh.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class


End Namespace
