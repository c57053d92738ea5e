''' <summary>
''' Three plain data classes carry cost-plan records between XML and code: cost items, quantity
''' items and one project header. Each is marked as an anonymous XML type, so XmlSerializer treats
''' it as the content of an element nested inside an enclosing type rather than as a named schema
''' type. Each property maps to an unqualified child element with exactly the same name. No method
''' here checks, computes or links anything. Every property is a bare get/set over a private field,
''' so any rule about the values belongs to whoever fills or reads these objects.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class BKIDataBkikp_kosten

    ''' <summary>
    ''' Integer fields read as 0 when their element is absent. They are always written out, even at
    ''' 0, because there is no matching Specified flag. After a round trip, a missing projektnummer
    ''' and a real 0 therefore look the same.
    ''' </summary>
    Private projektnummerField As Integer

    ''' <summary>
    ''' id and parent are independent integers. The class never checks that parent equals the id of
    ''' another record, or that ids are unique.
    ''' </summary>
    Private idField As Integer

    Private parentField As Integer

    ''' <summary>
    ''' String fields stay Nothing when their element is missing, and a Nothing value is left out
    ''' entirely on writing. An empty element such as &lt;art/&gt; comes back as an empty string, so
    ''' empty and absent remain distinguishable here, unlike the numeric fields.
    ''' </summary>
    Private artField As String

    Private codeField As String

    Private code_bezeichnungField As String

    Private lbField As String

    Private lb_bezeichnungField As String

    ''' <summary>
    ''' Decimal keeps decimal digits exactly, so a value such as 0.1 survives a round trip without
    ''' the rounding a binary floating type would add.
    ''' </summary>
    Private mengeField As Decimal

    ''' <summary>
    ''' einheit is free text stored beside menge, and no unit conversion happens. Two records whose
    ''' einheit differs cannot be summed correctly by menge alone.
    ''' </summary>
    Private einheitField As String

    ''' <summary>
    ''' netto and brutto are stored independently, and setting one never updates the other. No tax
    ''' rate is applied in this class, so a caller that changes one must recompute the other itself
    ''' if they are to agree.
    ''' </summary>
    Private nettoField As Decimal

    Private bruttoField As Decimal

    ''' <summary>
    ''' No length limit, trimming or other validation is applied to the text fields; whatever the
    ''' XML holds is stored.
    ''' </summary>
    Private langtextField As String

    Private kurztextField As String

    Private zustandField As String

    Private maßnahmeField As String

    Private notizField As String

    Private einsparungenField As String

    Private termineField As String

    Private architektField As String

    Private bauherrField As String

    Private fachingenieureField As String

    Private sonstigesField As String

    ''' <summary>
    ''' XmlSerializer needs this public parameterless constructor. It calls it before assigning each
    ''' element it finds, so every field starts at Nothing or 0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Unqualified form means the child element is matched by its local name in no namespace, even
    ''' when the enclosing element sits in a namespace.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property projektnummer() As Integer
        Get
            ' The accessors hold no logic, and because the class carries DebuggerStepThrough, a
            ' debugger steps over them rather than into them.
            Return Me.projektnummerField
        End Get
        Set(ByVal value As Integer)
            Me.projektnummerField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property id() As Integer
        Get
            Return Me.idField
        End Get
        Set(ByVal value As Integer)
            Me.idField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property parent() As Integer
        Get
            Return Me.parentField
        End Get
        Set(ByVal value As Integer)
            Me.parentField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property art() As String
        Get
            Return Me.artField
        End Get
        Set(ByVal value As String)
            Me.artField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property code() As String
        Get
            Return Me.codeField
        End Get
        Set(ByVal value As String)
            Me.codeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property code_bezeichnung() As String
        Get
            Return Me.code_bezeichnungField
        End Get
        Set(ByVal value As String)
            Me.code_bezeichnungField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property lb() As String
        Get
            Return Me.lbField
        End Get
        Set(ByVal value As String)
            Me.lbField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property lb_bezeichnung() As String
        Get
            Return Me.lb_bezeichnungField
        End Get
        Set(ByVal value As String)
            Me.lb_bezeichnungField = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal elements are parsed in the invariant XML number format, whatever the machine's
    ''' culture. &lt;menge&gt;12.5&lt;/menge&gt; gives 12.5, while &lt;menge&gt;12,5&lt;/menge&gt;
    ''' makes deserialization fail with an InvalidOperationException.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property menge() As Decimal
        Get
            Return Me.mengeField
        End Get
        Set(ByVal value As Decimal)
            Me.mengeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property einheit() As String
        Get
            Return Me.einheitField
        End Get
        Set(ByVal value As String)
            Me.einheitField = value
        End Set
    End Property

    ''' <summary>
    ''' Writing uses the same invariant format, so a value of 1234.5 is written as 1234.5, never
    ''' with a comma or a thousands separator.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property netto() As Decimal
        Get
            Return Me.nettoField
        End Get
        Set(ByVal value As Decimal)
            Me.nettoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property brutto() As Decimal
        Get
            Return Me.bruttoField
        End Get
        Set(ByVal value As Decimal)
            Me.bruttoField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property langtext() As String
        Get
            Return Me.langtextField
        End Get
        Set(ByVal value As String)
            Me.langtextField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property kurztext() As String
        Get
            Return Me.kurztextField
        End Get
        Set(ByVal value As String)
            Me.kurztextField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property zustand() As String
        Get
            Return Me.zustandField
        End Get
        Set(ByVal value As String)
            Me.zustandField = value
        End Set
    End Property

    ''' <summary>
    ''' The element name includes the ß exactly. An input element spelled another way does not
    ''' match, is skipped as unknown, and leaves this field Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property maßnahme() As String
        Get
            Return Me.maßnahmeField
        End Get
        Set(ByVal value As String)
            Me.maßnahmeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property notiz() As String
        Get
            Return Me.notizField
        End Get
        Set(ByVal value As String)
            Me.notizField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property einsparungen() As String
        Get
            Return Me.einsparungenField
        End Get
        Set(ByVal value As String)
            Me.einsparungenField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property termine() As String
        Get
            Return Me.termineField
        End Get
        Set(ByVal value As String)
            Me.termineField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property architekt() As String
        Get
            Return Me.architektField
        End Get
        Set(ByVal value As String)
            Me.architektField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property bauherr() As String
        Get
            Return Me.bauherrField
        End Get
        Set(ByVal value As String)
            Me.bauherrField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property fachingenieure() As String
        Get
            Return Me.fachingenieureField
        End Get
        Set(ByVal value As String)
            Me.fachingenieureField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property sonstiges() As String
        Get
            Return Me.sonstigesField
        End Get
        Set(ByVal value As String)
            Me.sonstigesField = value
        End Set
    End Property
End Class

''' <summary>
''' Quantity records reuse the first six element names of the cost record, plus menge and einheit,
''' with the same types. They have no lb fields, prices or texts. The two classes share no base
''' type, so a change to a shared field has to be made in both.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class BKIDataBkikp_mengen

    Private projektnummerField As Integer

    ''' <summary>
    ''' As in the cost records, id and parent are not checked against each other or against the ids
    ''' of any cost record.
    ''' </summary>
    Private idField As Integer

    Private parentField As Integer

    Private artField As String

    Private codeField As String

    Private code_bezeichnungField As String

    Private mengeField As Decimal

    Private einheitField As String

    Public Sub New()
        MyBase.New()
    End Sub

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property projektnummer() As Integer
        Get
            Return Me.projektnummerField
        End Get
        Set(ByVal value As Integer)
            Me.projektnummerField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property id() As Integer
        Get
            Return Me.idField
        End Get
        Set(ByVal value As Integer)
            Me.idField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property parent() As Integer
        Get
            Return Me.parentField
        End Get
        Set(ByVal value As Integer)
            Me.parentField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property art() As String
        Get
            Return Me.artField
        End Get
        Set(ByVal value As String)
            Me.artField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property code() As String
        Get
            Return Me.codeField
        End Get
        Set(ByVal value As String)
            Me.codeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property code_bezeichnung() As String
        Get
            Return Me.code_bezeichnungField
        End Get
        Set(ByVal value As String)
            Me.code_bezeichnungField = value
        End Set
    End Property

    ''' <summary>
    ''' Parsed and written with the same invariant Decimal format as the cost record's menge.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property menge() As Decimal
        Get
            Return Me.mengeField
        End Get
        Set(ByVal value As Decimal)
            Me.mengeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property einheit() As String
        Get
            Return Me.einheitField
        End Get
        Set(ByVal value As String)
            Me.einheitField = value
        End Set
    End Property
End Class

''' <summary>
''' Holds a single project header. projektnummer is the only field it shares with the other two
''' classes, and nothing here enforces that the numbers match across them.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class BKIDataBkikp_projekt

    ''' <summary>
    ''' Because projektnummer is an Integer, the text form is not kept:
    ''' &lt;projektnummer&gt;007&lt;/projektnummer&gt; reads as 7 and is written back as 7.
    ''' </summary>
    Private projektnummerField As Integer

    Private projektnameField As String

    Private plannameField As String

    Private plantitelField As String

    ''' <summary>
    ''' planstand is the only real date in these classes; a Date that was never set holds
    ''' Date.MinValue and is written out as that value.
    ''' </summary>
    Private planstandField As Date

    Private baupreisindexField As String

    ''' <summary>
    ''' bruttonetto is free text. It does not control whether netto, brutto or mwstsatz are used
    ''' anywhere in this class.
    ''' </summary>
    Private bruttonettoField As String

    ''' <summary>
    ''' The rate is stored exactly as given. Nothing here applies it to any netto or brutto value or
    ''' checks its range.
    ''' </summary>
    Private mwstsatzField As Decimal

    ''' <summary>
    ''' These schedule fields are plain strings, unlike planstand. Any text is accepted, nothing is
    ''' parsed or ordered, and comparing them as dates is left to the caller.
    ''' </summary>
    Private planungsbeginnField As String

    Private hauptvergabeField As String

    Private baubeginnField As String

    Private bauendeField As String

    Private bwzField As String

    Private bundeslandField As String

    Private kreisField As String

    ''' <summary>
    ''' Being a String, objnr keeps its text as written, including leading zeros that an Integer
    ''' field such as projektnummer would drop.
    ''' </summary>
    Private objnrField As String

    ''' <summary>
    ''' After construction, planstand is Date.MinValue and mwstsatz is 0; both are written out even
    ''' if the caller never sets them.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property projektnummer() As Integer
        Get
            Return Me.projektnummerField
        End Get
        Set(ByVal value As Integer)
            Me.projektnummerField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property projektname() As String
        Get
            Return Me.projektnameField
        End Get
        Set(ByVal value As String)
            Me.projektnameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property planname() As String
        Get
            Return Me.plannameField
        End Get
        Set(ByVal value As String)
            Me.plannameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property plantitel() As String
        Get
            Return Me.plantitelField
        End Get
        Set(ByVal value As String)
            Me.plantitelField = value
        End Set
    End Property

    ''' <summary>
    ''' DataType date writes only the calendar part, in the year-month-day xsd:date form, and drops
    ''' the time of day. On reading, text that is not a valid xsd:date makes deserialization fail.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
    Public Property planstand() As Date
        Get
            Return Me.planstandField
        End Get
        Set(ByVal value As Date)
            Me.planstandField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property baupreisindex() As String
        Get
            Return Me.baupreisindexField
        End Get
        Set(ByVal value As String)
            Me.baupreisindexField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property bruttonetto() As String
        Get
            Return Me.bruttonettoField
        End Get
        Set(ByVal value As String)
            Me.bruttonettoField = value
        End Set
    End Property

    ''' <summary>
    ''' Read with the same invariant Decimal format as menge, so 19 or 0.19 is accepted exactly as
    ''' written and never rescaled.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property mwstsatz() As Decimal
        Get
            Return Me.mwstsatzField
        End Get
        Set(ByVal value As Decimal)
            Me.mwstsatzField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property planungsbeginn() As String
        Get
            Return Me.planungsbeginnField
        End Get
        Set(ByVal value As String)
            Me.planungsbeginnField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property hauptvergabe() As String
        Get
            Return Me.hauptvergabeField
        End Get
        Set(ByVal value As String)
            Me.hauptvergabeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property baubeginn() As String
        Get
            Return Me.baubeginnField
        End Get
        Set(ByVal value As String)
            Me.baubeginnField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property bauende() As String
        Get
            Return Me.bauendeField
        End Get
        Set(ByVal value As String)
            Me.bauendeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property bwz() As String
        Get
            Return Me.bwzField
        End Get
        Set(ByVal value As String)
            Me.bwzField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property bundesland() As String
        Get
            Return Me.bundeslandField
        End Get
        Set(ByVal value As String)
            Me.bundeslandField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property kreis() As String
        Get
            Return Me.kreisField
        End Get
        Set(ByVal value As String)
            Me.kreisField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property objnr() As String
        Get
            Return Me.objnrField
        End Get
        Set(ByVal value As String)
            Me.objnrField = value
        End Set
    End Property
End Class
