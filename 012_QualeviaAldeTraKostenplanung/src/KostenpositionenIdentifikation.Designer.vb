Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Public Class KostenpositionenIdentifikation
    
    Private applicationReleaseInfoField As String
    
    Private counterField As String
    
    Private exportingApplicationField As String
    
    Private gUID_XMLFileField As String
    
    Private schnittstellenversionField As String
    
    Private timestampField As String
    
    Private projektField() As KostenpositionenIdentifikationProjekt
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property ApplicationReleaseInfo() As String
        Get
            Return Me.applicationReleaseInfoField
        End Get
        Set
            Me.applicationReleaseInfoField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Counter() As String
        Get
            Return Me.counterField
        End Get
        Set
            Me.counterField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property ExportingApplication() As String
        Get
            Return Me.exportingApplicationField
        End Get
        Set
            Me.exportingApplicationField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property GUID_XMLFile() As String
        Get
            Return Me.gUID_XMLFileField
        End Get
        Set
            Me.gUID_XMLFileField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Schnittstellenversion() As String
        Get
            Return Me.schnittstellenversionField
        End Get
        Set
            Me.schnittstellenversionField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Timestamp() As String
        Get
            Return Me.timestampField
        End Get
        Set
            Me.timestampField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Projekt", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Projekt() As KostenpositionenIdentifikationProjekt()
        Get
            Return Me.projektField
        End Get
        Set
            Me.projektField = Value
        End Set
    End Property
End Class
