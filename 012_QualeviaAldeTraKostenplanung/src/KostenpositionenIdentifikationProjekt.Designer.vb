Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Public Class KostenpositionenIdentifikationProjekt
    
    Private projekt_Anschrift_OrtField As String
    
    Private projekt_Anschrift_PLZField As String
    
    Private projekt_Anschrift_StrasseField As String
    
    Private projekt_BauleiterField As String
    
    Private projekt_FlurstueckNrField As String
    
    Private projekt_GrundstueckQMField As String
    
    Private projekt_GUIDField As String
    
    Private projekt_MandantenbezeichnungField As String
    
    Private projekt_MandantenNrField As String
    
    Private projekt_NrField As String
    
    Private projekt_ProjektleiterField As String
    
    Private projekt_SuchcodeField As String
    
    Private projekt_Termin_BaubeginnField As String
    
    Private projekt_Termin_FertigstellungSollField As String
    
    Private kostenpositionField() As KostenpositionenIdentifikationProjektKostenposition
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Projekt_Anschrift_Ort() As String
        Get
            Return Me.projekt_Anschrift_OrtField
        End Get
        Set
            Me.projekt_Anschrift_OrtField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Projekt_Anschrift_PLZ() As String
        Get
            Return Me.projekt_Anschrift_PLZField
        End Get
        Set
            Me.projekt_Anschrift_PLZField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Projekt_Anschrift_Strasse() As String
        Get
            Return Me.projekt_Anschrift_StrasseField
        End Get
        Set
            Me.projekt_Anschrift_StrasseField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Projekt_Bauleiter() As String
        Get
            Return Me.projekt_BauleiterField
        End Get
        Set
            Me.projekt_BauleiterField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Projekt_FlurstueckNr() As String
        Get
            Return Me.projekt_FlurstueckNrField
        End Get
        Set
            Me.projekt_FlurstueckNrField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Projekt_GrundstueckQM() As String
        Get
            Return Me.projekt_GrundstueckQMField
        End Get
        Set
            Me.projekt_GrundstueckQMField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Projekt_GUID() As String
        Get
            Return Me.projekt_GUIDField
        End Get
        Set
            Me.projekt_GUIDField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Projekt_Mandantenbezeichnung() As String
        Get
            Return Me.projekt_MandantenbezeichnungField
        End Get
        Set
            Me.projekt_MandantenbezeichnungField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Projekt_MandantenNr() As String
        Get
            Return Me.projekt_MandantenNrField
        End Get
        Set
            Me.projekt_MandantenNrField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Projekt_Nr() As String
        Get
            Return Me.projekt_NrField
        End Get
        Set
            Me.projekt_NrField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Projekt_Projektleiter() As String
        Get
            Return Me.projekt_ProjektleiterField
        End Get
        Set
            Me.projekt_ProjektleiterField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Projekt_Suchcode() As String
        Get
            Return Me.projekt_SuchcodeField
        End Get
        Set
            Me.projekt_SuchcodeField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Projekt_Termin_Baubeginn() As String
        Get
            Return Me.projekt_Termin_BaubeginnField
        End Get
        Set
            Me.projekt_Termin_BaubeginnField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Projekt_Termin_FertigstellungSoll() As String
        Get
            Return Me.projekt_Termin_FertigstellungSollField
        End Get
        Set
            Me.projekt_Termin_FertigstellungSollField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Kostenposition", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Kostenposition() As KostenpositionenIdentifikationProjektKostenposition()
        Get
            Return Me.kostenpositionField
        End Get
        Set
            Me.kostenpositionField = Value
        End Set
    End Property
End Class
