Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true),  _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=false)>  _
Public Class Kostenpositionen
    
    Private itemsField() As KostenpositionenIdentifikation
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Identifikation", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Items() As KostenpositionenIdentifikation()
        Get
            Return Me.itemsField
        End Get
        Set
            Me.itemsField = Value
        End Set
    End Property
End Class
