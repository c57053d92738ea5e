' Maps an e-mail XML document onto classes for XmlSerializer. NewDataSet holds each netbppopemail
' as a directly repeated child element with no wrapper element. Because netbppopemail also carries
' XmlRoot with an empty namespace, it can be the document root on its own. Each message has
' address, name and subject as simple child elements, plus repeated bodytext and attachment
' elements whose objects hold only the element's text. Child elements are unqualified, so they are
' read and written without a namespace prefix.
Imports System.Xml

<Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)> _
Public Class netbppopemail
    Private toaddressField As String

    Private tonameField As String

    Private subjectField As String

    ''' <summary>
    ''' One entry per bodytext element, in document order; because IsNullable is True, an entry set
    ''' to Nothing is written as an empty element marked xsi:nil rather than being skipped.
    ''' </summary>
    Private bodytextField() As netbppopemailBodytext

    ''' <summary>
    ''' Attachment elements are handled the same way as bodytext: repeated without a wrapper, with
    ''' xsi:nil written for Nothing entries.
    ''' </summary>
    Private attachmentField() As netbppopemailAttachment

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property toaddress() As String
        Get
            Return Me.toaddressField
        End Get
        Set(value As String)
            Me.toaddressField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property toname() As String
        Get
            Return Me.tonameField
        End Get
        Set(value As String)
            Me.tonameField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property subject() As String
        Get
            Return Me.subjectField
        End Get
        Set(value As String)
            Me.subjectField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("bodytext", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=True)> _
    Public Property bodytext() As netbppopemailBodytext()
        Get
            Return Me.bodytextField
        End Get
        Set(value As netbppopemailBodytext())
            Me.bodytextField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("attachment", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=True)> _
    Public Property attachment() As netbppopemailAttachment()
        Get
            Return Me.attachmentField
        End Get
        Set(value As netbppopemailAttachment())
            Me.attachmentField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class netbppopemailBodytext

    ''' <summary>
    ''' XmlText maps the text between the bodytext tags rather than a child element, so
    ''' &lt;bodytext&gt;Hello&lt;/bodytext&gt; gives a Value of "Hello".
    ''' </summary>
    Private valueField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlTextAttribute()> _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(value As String)
            Me.valueField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class netbppopemailAttachment

    ''' <summary>
    ''' Uses the same text-content mapping as the body text class, applied to one attachment
    ''' element.
    ''' </summary>
    Private valueField As String

    '''<remarks/>
    <System.Xml.Serialization.XmlTextAttribute()> _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(value As String)
            Me.valueField = value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.1432"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=False)> _
Public Class NewDataSet

    ''' <summary>
    ''' Filled from the netbppopemail children of the root, with one array entry per element, in
    ''' order.
    ''' </summary>
    Private itemsField() As netbppopemail

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("netbppopemail")> _
    Public Property Items() As netbppopemail()
        Get
            Return Me.itemsField
        End Get
        Set(value As netbppopemail())
            Me.itemsField = value
        End Set
    End Property
End Class
