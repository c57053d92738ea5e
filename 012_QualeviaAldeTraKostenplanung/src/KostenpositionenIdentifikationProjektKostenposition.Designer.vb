Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Public Class KostenpositionenIdentifikationProjektKostenposition
    
    Private koPos_BezeichnungField As String
    
    Private koPos_GewerkeGruppenNummerField As String
    
    Private koPos_GUIDField As String
    
    Private koPos_Kosten_BudgetField As String
    
    Private koPos_Kosten_SchaetzwertField As String
    
    Private koPos_KostenartField As String
    
    Private koPos_NummerField As String
    
    Private handwerkervertragField() As KostenpositionenIdentifikationProjektKostenpositionHandwerkervertrag
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property KoPos_Bezeichnung() As String
        Get
            Return Me.koPos_BezeichnungField
        End Get
        Set
            Me.koPos_BezeichnungField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property KoPos_GewerkeGruppenNummer() As String
        Get
            Return Me.koPos_GewerkeGruppenNummerField
        End Get
        Set
            Me.koPos_GewerkeGruppenNummerField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property KoPos_GUID() As String
        Get
            Return Me.koPos_GUIDField
        End Get
        Set
            Me.koPos_GUIDField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property KoPos_Kosten_Budget() As String
        Get
            Return Me.koPos_Kosten_BudgetField
        End Get
        Set
            Me.koPos_Kosten_BudgetField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property KoPos_Kosten_Schaetzwert() As String
        Get
            Return Me.koPos_Kosten_SchaetzwertField
        End Get
        Set
            Me.koPos_Kosten_SchaetzwertField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property KoPos_Kostenart() As String
        Get
            Return Me.koPos_KostenartField
        End Get
        Set
            Me.koPos_KostenartField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property KoPos_Nummer() As String
        Get
            Return Me.koPos_NummerField
        End Get
        Set
            Me.koPos_NummerField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Handwerkervertrag", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Handwerkervertrag() As KostenpositionenIdentifikationProjektKostenpositionHandwerkervertrag()
        Get
            Return Me.handwerkervertragField
        End Get
        Set
            Me.handwerkervertragField = Value
        End Set
    End Property
End Class
