Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true)>  _
Public Class KostenpositionenIdentifikationProjektKostenpositionHandwerkervertrag
    
    Private hwVertrag_AbzugFuerBauschild_prozField As String
    
    Private hwVertrag_AbzugFuerSchutt_prozField As String
    
    Private hwVertrag_AbzugFuerSonstiges_prozField As String
    
    Private hwVertrag_AbzugFuerSonstiges_TextField As String
    
    Private hwVertrag_AbzugFuerStrom_prozField As String
    
    Private hwVertrag_AbzugFuerVersicherung_prozField As String
    
    Private hwVertrag_AbzugFuerWasser_prozField As String
    
    Private hwVertrag_AngebotsdatumField As String
    
    Private hwVertrag_AngebotsnummerField As String
    
    Private hwVertrag_Bankbuergschaft_Gewaehrleistung_BetragField As String
    
    Private hwVertrag_Bankbuergschaft_Gewaehrleistung_vorhandenField As String
    
    Private hwVertrag_Bankbuergschaft_Sicherheit_BetragField As String
    
    Private hwVertrag_Bankbuergschaft_Sicherheit_vorhandenField As String
    
    Private hwVertrag_Bauabzugsteuer_Freistellung_DatumField As String
    
    Private hwVertrag_Bauabzugsteuer_Freistellung_SicherheitsnummerField As String
    
    Private hwVertrag_Bauabzugsteuer_Freistellung_vorhandenField As String
    
    Private hwVertrag_Einbehalt_Gewaehrleistung_prozField As String
    
    Private hwVertrag_Einbehalt_Gewaehrleistung_vereinbartField As String
    
    Private hwVertrag_Einbehalt_Sicherheit_prozField As String
    
    Private hwVertrag_Einbehalt_Sicherheit_vereinbartField As String
    
    Private hwVertrag_Gewährleistung_JahreField As String
    
    Private hwVertrag_IstBauleistungField As String
    
    Private hwVertrag_Kosten_AngebotssummeField As String
    
    Private hwVertrag_Kosten_VergabewertField As String
    
    Private hwVertrag_LeistungField As String
    
    Private hwVertrag_MwSt_prozField As String
    
    Private hwVertrag_NachlassVereinbart_prozField As String
    
    Private hwVertrag_Nachtraege_geschaetzt_iVeField As String
    
    Private hwVertrag_Nachtraege_geschaetzt_iVneField As String
    
    Private hwVertrag_Nachtraege_vergeben_iVeField As String
    
    Private hwVertrag_Nachtraege_vergeben_iVneField As String
    
    Private hwVertrag_Pauschalbuergschaft_prozField As String
    
    Private hwVertrag_Pauschalbuergschaft_vorhandenField As String
    
    Private hwVertrag_schlussgerechnetField As String
    
    Private hwVertrag_SkontoVereinbart_prozField As String
    
    Private hwVertrag_VertragsDatumField As String
    
    Private hwVertrag_VertragsnummerField As String
    
    Private hwVertrag_VertragsnummerExternField As String
    
    Private hwVertrag_Zahlungsfrist_TageField As String
    
    Private handwerkerField() As KostenpositionenIdentifikationProjektKostenpositionHandwerkervertragHandwerker
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_AbzugFuerBauschild_proz() As String
        Get
            Return Me.hwVertrag_AbzugFuerBauschild_prozField
        End Get
        Set
            Me.hwVertrag_AbzugFuerBauschild_prozField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_AbzugFuerSchutt_proz() As String
        Get
            Return Me.hwVertrag_AbzugFuerSchutt_prozField
        End Get
        Set
            Me.hwVertrag_AbzugFuerSchutt_prozField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_AbzugFuerSonstiges_proz() As String
        Get
            Return Me.hwVertrag_AbzugFuerSonstiges_prozField
        End Get
        Set
            Me.hwVertrag_AbzugFuerSonstiges_prozField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_AbzugFuerSonstiges_Text() As String
        Get
            Return Me.hwVertrag_AbzugFuerSonstiges_TextField
        End Get
        Set
            Me.hwVertrag_AbzugFuerSonstiges_TextField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_AbzugFuerStrom_proz() As String
        Get
            Return Me.hwVertrag_AbzugFuerStrom_prozField
        End Get
        Set
            Me.hwVertrag_AbzugFuerStrom_prozField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_AbzugFuerVersicherung_proz() As String
        Get
            Return Me.hwVertrag_AbzugFuerVersicherung_prozField
        End Get
        Set
            Me.hwVertrag_AbzugFuerVersicherung_prozField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_AbzugFuerWasser_proz() As String
        Get
            Return Me.hwVertrag_AbzugFuerWasser_prozField
        End Get
        Set
            Me.hwVertrag_AbzugFuerWasser_prozField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Angebotsdatum() As String
        Get
            Return Me.hwVertrag_AngebotsdatumField
        End Get
        Set
            Me.hwVertrag_AngebotsdatumField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Angebotsnummer() As String
        Get
            Return Me.hwVertrag_AngebotsnummerField
        End Get
        Set
            Me.hwVertrag_AngebotsnummerField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Bankbuergschaft_Gewaehrleistung_Betrag() As String
        Get
            Return Me.hwVertrag_Bankbuergschaft_Gewaehrleistung_BetragField
        End Get
        Set
            Me.hwVertrag_Bankbuergschaft_Gewaehrleistung_BetragField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Bankbuergschaft_Gewaehrleistung_vorhanden() As String
        Get
            Return Me.hwVertrag_Bankbuergschaft_Gewaehrleistung_vorhandenField
        End Get
        Set
            Me.hwVertrag_Bankbuergschaft_Gewaehrleistung_vorhandenField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Bankbuergschaft_Sicherheit_Betrag() As String
        Get
            Return Me.hwVertrag_Bankbuergschaft_Sicherheit_BetragField
        End Get
        Set
            Me.hwVertrag_Bankbuergschaft_Sicherheit_BetragField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Bankbuergschaft_Sicherheit_vorhanden() As String
        Get
            Return Me.hwVertrag_Bankbuergschaft_Sicherheit_vorhandenField
        End Get
        Set
            Me.hwVertrag_Bankbuergschaft_Sicherheit_vorhandenField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Bauabzugsteuer_Freistellung_Datum() As String
        Get
            Return Me.hwVertrag_Bauabzugsteuer_Freistellung_DatumField
        End Get
        Set
            Me.hwVertrag_Bauabzugsteuer_Freistellung_DatumField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Bauabzugsteuer_Freistellung_Sicherheitsnummer() As String
        Get
            Return Me.hwVertrag_Bauabzugsteuer_Freistellung_SicherheitsnummerField
        End Get
        Set
            Me.hwVertrag_Bauabzugsteuer_Freistellung_SicherheitsnummerField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Bauabzugsteuer_Freistellung_vorhanden() As String
        Get
            Return Me.hwVertrag_Bauabzugsteuer_Freistellung_vorhandenField
        End Get
        Set
            Me.hwVertrag_Bauabzugsteuer_Freistellung_vorhandenField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Einbehalt_Gewaehrleistung_proz() As String
        Get
            Return Me.hwVertrag_Einbehalt_Gewaehrleistung_prozField
        End Get
        Set
            Me.hwVertrag_Einbehalt_Gewaehrleistung_prozField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Einbehalt_Gewaehrleistung_vereinbart() As String
        Get
            Return Me.hwVertrag_Einbehalt_Gewaehrleistung_vereinbartField
        End Get
        Set
            Me.hwVertrag_Einbehalt_Gewaehrleistung_vereinbartField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Einbehalt_Sicherheit_proz() As String
        Get
            Return Me.hwVertrag_Einbehalt_Sicherheit_prozField
        End Get
        Set
            Me.hwVertrag_Einbehalt_Sicherheit_prozField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Einbehalt_Sicherheit_vereinbart() As String
        Get
            Return Me.hwVertrag_Einbehalt_Sicherheit_vereinbartField
        End Get
        Set
            Me.hwVertrag_Einbehalt_Sicherheit_vereinbartField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Gewährleistung_Jahre() As String
        Get
            Return Me.hwVertrag_Gewährleistung_JahreField
        End Get
        Set
            Me.hwVertrag_Gewährleistung_JahreField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_IstBauleistung() As String
        Get
            Return Me.hwVertrag_IstBauleistungField
        End Get
        Set
            Me.hwVertrag_IstBauleistungField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Kosten_Angebotssumme() As String
        Get
            Return Me.hwVertrag_Kosten_AngebotssummeField
        End Get
        Set
            Me.hwVertrag_Kosten_AngebotssummeField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Kosten_Vergabewert() As String
        Get
            Return Me.hwVertrag_Kosten_VergabewertField
        End Get
        Set
            Me.hwVertrag_Kosten_VergabewertField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Leistung() As String
        Get
            Return Me.hwVertrag_LeistungField
        End Get
        Set
            Me.hwVertrag_LeistungField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_MwSt_proz() As String
        Get
            Return Me.hwVertrag_MwSt_prozField
        End Get
        Set
            Me.hwVertrag_MwSt_prozField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_NachlassVereinbart_proz() As String
        Get
            Return Me.hwVertrag_NachlassVereinbart_prozField
        End Get
        Set
            Me.hwVertrag_NachlassVereinbart_prozField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Nachtraege_geschaetzt_iVe() As String
        Get
            Return Me.hwVertrag_Nachtraege_geschaetzt_iVeField
        End Get
        Set
            Me.hwVertrag_Nachtraege_geschaetzt_iVeField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Nachtraege_geschaetzt_iVne() As String
        Get
            Return Me.hwVertrag_Nachtraege_geschaetzt_iVneField
        End Get
        Set
            Me.hwVertrag_Nachtraege_geschaetzt_iVneField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Nachtraege_vergeben_iVe() As String
        Get
            Return Me.hwVertrag_Nachtraege_vergeben_iVeField
        End Get
        Set
            Me.hwVertrag_Nachtraege_vergeben_iVeField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Nachtraege_vergeben_iVne() As String
        Get
            Return Me.hwVertrag_Nachtraege_vergeben_iVneField
        End Get
        Set
            Me.hwVertrag_Nachtraege_vergeben_iVneField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Pauschalbuergschaft_proz() As String
        Get
            Return Me.hwVertrag_Pauschalbuergschaft_prozField
        End Get
        Set
            Me.hwVertrag_Pauschalbuergschaft_prozField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Pauschalbuergschaft_vorhanden() As String
        Get
            Return Me.hwVertrag_Pauschalbuergschaft_vorhandenField
        End Get
        Set
            Me.hwVertrag_Pauschalbuergschaft_vorhandenField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_schlussgerechnet() As String
        Get
            Return Me.hwVertrag_schlussgerechnetField
        End Get
        Set
            Me.hwVertrag_schlussgerechnetField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_SkontoVereinbart_proz() As String
        Get
            Return Me.hwVertrag_SkontoVereinbart_prozField
        End Get
        Set
            Me.hwVertrag_SkontoVereinbart_prozField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_VertragsDatum() As String
        Get
            Return Me.hwVertrag_VertragsDatumField
        End Get
        Set
            Me.hwVertrag_VertragsDatumField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Vertragsnummer() As String
        Get
            Return Me.hwVertrag_VertragsnummerField
        End Get
        Set
            Me.hwVertrag_VertragsnummerField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_VertragsnummerExtern() As String
        Get
            Return Me.hwVertrag_VertragsnummerExternField
        End Get
        Set
            Me.hwVertrag_VertragsnummerExternField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HwVertrag_Zahlungsfrist_Tage() As String
        Get
            Return Me.hwVertrag_Zahlungsfrist_TageField
        End Get
        Set
            Me.hwVertrag_Zahlungsfrist_TageField = Value
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Handwerker", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Handwerker() As KostenpositionenIdentifikationProjektKostenpositionHandwerkervertragHandwerker()
        Get
            Return Me.handwerkerField
        End Get
        Set
            Me.handwerkerField = Value
        End Set
    End Property
End Class
