' Holds the data classes that record where a text came from, and turns them into XML and back.
' cTextQuellenHistory is the XML root. Its Items array mixes objects of nine source classes, and
' the serializer picks each element name from the runtime type of the entry. Entries are added one
' at a time through AddTQ, which grows the array by one slot per call. Each source class is a flat
' record of string or numeric fields that the serializer reads and writes through public
' properties. clsApp stands apart: it is a COM-visible class that reports a constant flag and the
' running assembly's name and folder.
Option Explicit On
Option Strict On

Imports System.Xml.Serialization

''' <summary>
''' Root type of the history document. It is anonymous and has no namespace, so the root element is
''' named after the class and its children carry no namespace prefix.
''' </summary>
<Serializable(),
XmlTypeAttribute(AnonymousType:=True),
XmlRootAttribute([Namespace]:="", IsNullable:=False)> _
Public Class cTextQuellenHistory

    ''' <summary>
    ''' Backing array for Items. It stays Nothing until the first AddTQ call or until
    ''' deserialization fills it, so readers must expect Nothing rather than an empty array.
    ''' </summary>
    Private itemsField() As Object
    ''' <summary>
    ''' Backing array for AnyAttr. The serializer fills it with root attributes that no member maps
    ''' to.
    ''' </summary>
    Private anyAttrField() As System.Xml.XmlAttribute

    ''' <summary>
    ''' Each attribute pairs an element name with a class. While writing, an entry of type
    ''' cTextQuelleSTL becomes a TextQuelleSTL element. While reading, each element name is mapped
    ''' back to its class. An entry of any type not listed here has no mapping, so adding a new
    ''' source class requires a new line in this list.
    ''' </summary>
    <XmlElementAttribute("TextQuelleLB", GetType(cTextQuelleLB), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
    XmlElementAttribute("TextQuelleLV", GetType(cTextQuelleLV), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
    XmlElementAttribute("TextQuelleElKat", GetType(cTextQuelleElKat), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
    XmlElementAttribute("TextQuelleElKatNeu", GetType(cTextQuelleElKatNeu), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
    XmlElementAttribute("TextQuelleSTLBBau", GetType(cTextQuelleSTLBBau), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
    XmlElementAttribute("TextQuelleBKI", GetType(cTextQuelleBKI), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
    XmlElementAttribute("TextQuelleSIRADOS", GetType(cTextQuelleSIRADOS), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
    XmlElementAttribute("TextQuelleSTL", GetType(cTextQuelleSTL), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),
    XmlElementAttribute("TextQuelleElSirADosLIVE", GetType(cTextQuelleElSirADosLIVE), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set(ByVal value() As Object)
            Me.itemsField = value
        End Set
    End Property

    ''' <summary>
    ''' Root attributes that no other member maps to are kept here on read and written back on
    ''' write, so unknown attributes survive a load/save round trip.
    ''' </summary>
    <XmlAnyAttributeAttribute()> _
    Public Property AnyAttr() As System.Xml.XmlAttribute()
        Get
            Return Me.anyAttrField
        End Get
        Set(ByVal value() As System.Xml.XmlAttribute)
            Me.anyAttrField = value
        End Set
    End Property

    ''' <summary>
    ''' Appends one source record to the end of Items; the order of calls is the order of the
    ''' history. Each call makes a new array one slot longer, so each add costs time proportional to
    ''' the current length.
    ''' </summary>
    Public Sub AddTQ(ByVal parTextQuelleXXX As Object)

        ' The first add creates a one-element array instead of resizing, because Array.Resize on
        ' Nothing would produce a one-element array too but the explicit branch places the item
        ' directly at index 0.
        If IsNothing(itemsField) Then
            itemsField = CType(Array.CreateInstance(GetType(Object), 1), Object())
            itemsField(0) = parTextQuelleXXX
        Else
            ' After the resize the new last slot is Nothing. LastIndexOf searches from the end, so
            ' it always finds that new slot, even when earlier entries are Nothing. For example,
            ' with 3 items the array grows to 4, LastIndexOf returns 3, and the value lands at
            ' index 3.
            Array.Resize(itemsField, itemsField.GetLength(0) + 1)
            itemsField.SetValue(parTextQuelleXXX, Array.LastIndexOf(itemsField, Nothing))
        End If

    End Sub

End Class
''' <summary>
''' Records a text taken from a database, identified by the number, database name, text ID and key
''' fields below, together with a selection value, a price column and a time value.
''' </summary>
<Serializable(),
XmlTypeAttribute(AnonymousType:=True)> _
Public Class cTextQuelleLB
    Private mvarLBNr As String
    Private mvarLBDBNameOhneExt As String
    Private mvarTexteID As Int32
    Private mvarStammtextKey As String
    Private mvarStammtextSelection As Double
    Private mvarPreisSpalte As Int16
    Private mvarZeit As Double

    ''' <summary>
    ''' The parameterless constructor is what XmlSerializer uses to create instances while reading,
    ''' so it must stay public.
    ''' </summary>
    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Sets every field in one step, for code that builds a history entry. The serializer uses the
    ''' parameterless constructor instead and then assigns the properties.
    ''' </summary>
    Public Sub New(ByVal parLBNr As String, ByVal parLBDBNameOhneExt As String, ByVal parTexteID As Int32, ByVal parStammtextKey As String, ByVal parStammtextSelection As Double, ByVal parPreisSpalte As Int16, ByVal parZeit As Double)
        mvarLBNr = parLBNr
        mvarLBDBNameOhneExt = parLBDBNameOhneExt
        mvarTexteID = parTexteID
        mvarStammtextKey = parStammtextKey
        mvarStammtextSelection = parStammtextSelection
        mvarPreisSpalte = parPreisSpalte
        mvarZeit = parZeit
    End Sub

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property LBNr As String
        Get
            Return mvarLBNr
        End Get
        Set(value As String)
            mvarLBNr = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property LBDBNameOhneExt As String
        Get
            Return mvarLBDBNameOhneExt
        End Get
        Set(value As String)
            mvarLBDBNameOhneExt = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property TexteID As Int32
        Get
            Return mvarTexteID
        End Get
        Set(value As Int32)
            mvarTexteID = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property StammtextKey As String
        Get
            Return mvarStammtextKey
        End Get
        Set(value As String)
            mvarStammtextKey = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property StammtextSelection As Double
        Get
            Return mvarStammtextSelection
        End Get
        Set(value As Double)
            mvarStammtextSelection = value
        End Set
    End Property


    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property PreisSpalte As Int16
        Get
            Return mvarPreisSpalte
        End Get
        Set(value As Int16)
            mvarPreisSpalte = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike its siblings, this property has no XmlElement attribute. It is still written as an
    ''' element named Zeit, using the serializer's defaults.
    ''' </summary>
    Public Property Zeit As Double
        Get
            Return mvarZeit
        End Get
        Set(value As Double)
            mvarZeit = value
        End Set
    End Property
End Class
''' <summary>
''' Records a text taken from a database, stored as the database name without extension plus a
''' numeric ID.
''' </summary>
<Serializable(),
XmlTypeAttribute(AnonymousType:=True)> _
Public Class cTextQuelleLV
    Private mvarLVDBNameOhneExt As String
    Private mvarLVID As Int32

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Stores both identifying values. Neither is checked.
    ''' </summary>
    Sub New(ByVal parLVDBNameOhneExt As String, ByVal parLVID As Int32)
        mvarLVDBNameOhneExt = parLVDBNameOhneExt
        mvarLVID = parLVID
    End Sub

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property LVDBNameOhneExt As String
        Get
            Return mvarLVDBNameOhneExt
        End Get
        Set(value As String)
            mvarLVDBNameOhneExt = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property LVID As Int32
        Get
            Return mvarLVID
        End Get
        Set(value As Int32)
            mvarLVID = value
        End Set
    End Property

End Class
''' <summary>
''' Records an element reference as three separate number strings, named coarse, macro and fine.
''' </summary>
<Serializable(),
XmlTypeAttribute(AnonymousType:=True)> _
Public Class cTextQuelleElKat
    Private mvarElementNrGrob As String
    Private mvarElementNrMakro As String
    Private mvarElementNrFein As String

    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal parElementNrGrob As String, ByVal parElementNrMakro As String, ByVal parElementNrFein As String)
        mvarElementNrGrob = parElementNrGrob
        mvarElementNrMakro = parElementNrMakro
        mvarElementNrFein = parElementNrFein
    End Sub

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property ElementNrGrob As String
        Get
            Return mvarElementNrGrob
        End Get
        Set(value As String)
            mvarElementNrGrob = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property ElementNrMakro As String
        Get
            Return mvarElementNrMakro
        End Get
        Set(value As String)
            mvarElementNrMakro = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property ElementNrFein As String
        Get
            Return mvarElementNrFein
        End Get
        Set(value As String)
            mvarElementNrFein = value
        End Set
    End Property
End Class
''' <summary>
''' Records an element reference as a GUID string plus an element number, both kept as plain strings
''' without format checks.
''' </summary>
<Serializable(),
XmlTypeAttribute(AnonymousType:=True)> _
Public Class cTextQuelleElKatNeu
    Private mvarELEGUID As String
    Private mvarELENR As String

    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal parELEGUID As String, ByVal parELENR As String)
        mvarELEGUID = parELEGUID
        mvarELENR = parELENR
    End Sub

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property ELEGUID As String
        Get
            Return mvarELEGUID
        End Get
        Set(value As String)
            mvarELEGUID = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property ELENR As String
        Get
            Return mvarELENR
        End Get
        Set(value As String)
            mvarELENR = value
        End Set
    End Property
End Class
''' <summary>
''' Same shape as cTextQuelleElKatNeu, but the first value is an ID instead of a GUID. The two types
''' are told apart in XML only by their element names in the root's mapping.
''' </summary>
<Serializable(),
XmlTypeAttribute(AnonymousType:=True)> _
Public Class cTextQuelleElSirADosLIVE
    Private mvarELEID As String
    Private mvarELENR As String

    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal parELEID As String, ByVal parELENR As String)
        mvarELEID = parELEID
        mvarELENR = parELENR
    End Sub

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property ELEID As String
        Get
            Return mvarELEID
        End Get
        Set(value As String)
            mvarELEID = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property ELENR As String
        Get
            Return mvarELENR
        End Get
        Set(value As String)
            mvarELENR = value
        End Set
    End Property
End Class
''' <summary>
''' Records a catalogue position: catalogue name, year and month, ident, product GUID, formula and
''' variables strings, a key, and a completeness flag.
''' </summary>
<Serializable(),
XmlTypeAttribute(AnonymousType:=True)> _
Public Class cTextQuelleSTLBBau
    Private mvarSTLBKatalogName As String
    Private mvarSTLBKatalogYear As String
    Private mvarSTLBKatalogMonth As String
    Private mvarSTLBIdent As String
    Private mvarSTLBProductGUID As String
    Private mvarSTLBDBDKosEleFormel As String
    Private mvarSTLBDBDKosEleVariablen As String
    Private mvarSTLBDBDBIMKey As String
    Private mvarSTLBPosIsComplete As String 'TRUE
    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Stores all values unchanged. The completeness flag is assigned to the field directly, so it
    ''' skips the normalising setter and is only normalised when read.
    ''' </summary>
    Sub New(ByVal parSTLBKatalogName As String, ByVal parSTLBKatalogYear As String, ByVal parSTLBKatalogMonth As String, ByVal parSTLBIdent As String, ByVal parSTLBProductGUID As String, ByVal parSTLBDBDKosEleFormel As String, ByVal parSTLBDBDKOsEleVariablen As String, ByVal parSTLBDBDBIMKey As String, ByVal parSTLBPosIsComplete As String)
        mvarSTLBKatalogName = parSTLBKatalogName
        mvarSTLBKatalogYear = parSTLBKatalogYear
        mvarSTLBKatalogMonth = parSTLBKatalogMonth
        mvarSTLBIdent = parSTLBIdent
        mvarSTLBProductGUID = parSTLBProductGUID
        mvarSTLBDBDKosEleFormel = parSTLBDBDKosEleFormel
        mvarSTLBDBDKosEleVariablen = parSTLBDBDKOsEleVariablen
        mvarSTLBDBDBIMKey = parSTLBDBDBIMKey
        mvarSTLBPosIsComplete = parSTLBPosIsComplete
    End Sub

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property STLBKatalogName As String
        Get
            Return mvarSTLBKatalogName
        End Get
        Set(value As String)
            mvarSTLBKatalogName = value
        End Set
    End Property

    ''' <summary>
    ''' The XML element is named after the property (STLBYear), not the field. The constructor's
    ''' year argument therefore appears under STLBYear, and renaming this property changes the
    ''' element name in saved files.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property STLBYear As String
        Get
            Return mvarSTLBKatalogYear
        End Get
        Set(value As String)
            mvarSTLBKatalogYear = value
        End Set
    End Property

    ''' <summary>
    ''' Same naming rule as STLBYear: the constructor's month argument is read and written as the
    ''' STLBMonth element.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property STLBMonth As String
        Get
            Return mvarSTLBKatalogMonth
        End Get
        Set(value As String)
            mvarSTLBKatalogMonth = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property STLBIdent As String
        Get
            Return mvarSTLBIdent
        End Get
        Set(value As String)
            mvarSTLBIdent = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property STLBDBDBIMKey As String
        Get
            Return mvarSTLBDBDBIMKey
        End Get
        Set(value As String)
            mvarSTLBDBDBIMKey = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property STLBProductGUID As String
        Get
            Return mvarSTLBProductGUID
        End Get
        Set(value As String)
            mvarSTLBProductGUID = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property STLBDBDKosEleFormel As String
        Get
            Return mvarSTLBDBDKosEleFormel
        End Get
        Set(value As String)
            mvarSTLBDBDKosEleFormel = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property STLBDBDKosEleVariablen As String
        Get
            Return mvarSTLBDBDKosEleVariablen
        End Get
        Set(value As String)
            mvarSTLBDBDKosEleVariablen = value
        End Set
    End Property

    ''' <summary>
    ''' The getter and setter treat input differently. Read: Nothing, blank, or "true" in any case
    ''' with surrounding spaces gives "TRUE"; any other text gives "FALSE". Write: only the exact
    ''' string "FALSE" stores "FALSE"; everything else, including "false", " FALSE" and Nothing,
    ''' stores "TRUE". For example, setting "no" stores "TRUE", while a constructor value of "no"
    ''' reads back as "FALSE".
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property STLBPosIsComplete As String
        Get
            Dim rValue As String = "FALSE"

            If IsNothing(mvarSTLBPosIsComplete) OrElse mvarSTLBPosIsComplete.Trim = "" OrElse mvarSTLBPosIsComplete.ToUpper.Trim = "TRUE" Then
                rValue = "TRUE"
            Else
                rValue = "FALSE"
            End If


            Return rValue
        End Get
        Set(value As String)
            If value <> "FALSE" Then
                mvarSTLBPosIsComplete = "TRUE"
            Else
                mvarSTLBPosIsComplete = "FALSE"
            End If
        End Set
    End Property

End Class
''' <summary>
''' Has no members, so a TextQuelleBKI entry is written as an empty element and only marks that the
''' text came from this source.
''' </summary>
<Serializable(),
XmlTypeAttribute(AnonymousType:=True)> _
Public Class cTextQuelleBKI


End Class
''' <summary>
''' Records a text by a single position number string.
''' </summary>
<Serializable(),
XmlTypeAttribute(AnonymousType:=True)> _
Public Class cTextQuelleSIRADOS
    Private mvarPositionsnummer As String

    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal parPositionsnummer As String)
        mvarPositionsnummer = parPositionsnummer
    End Sub

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property Positionsnummer As String
        Get
            Return mvarPositionsnummer
        End Get
        Set(value As String)
            mvarPositionsnummer = value
        End Set
    End Property
End Class
''' <summary>
''' Records a text from a catalogue: number, sub-source, the database for one sub-source, month-year
''' and a position flag, all kept as strings.
''' </summary>
<Serializable(),
XmlTypeAttribute(AnonymousType:=True)> _
Public Class cTextQuelleSTL
    Private mvarStlbNr As String 'STLB-Nr
    Private mvarTextQuelle As String 'Bau oder Baro
    Private mvarQuellLB As String 'bei Baro aus der LB
    Private mvarStlbMonatJahr As String 'MonatJahr
    Private mvarPosKZ As String 'Positions-Kennzeichen 0,1,2,3

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Stores all five values as given. The position flag is not checked against the listed values.
    ''' </summary>
    Sub New(ByVal parStlbNr As String, ByVal parTextQuelle As String, ByVal parQuellLB As String, ByVal parStlbMonatJahr As String, ByVal parPosKZ As String)
        mvarStlbNr = parStlbNr
        mvarTextQuelle = parTextQuelle
        mvarQuellLB = parQuellLB
        mvarStlbMonatJahr = parStlbMonatJahr
        mvarPosKZ = parPosKZ
    End Sub

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property StlbNr As String
        Get
            Return mvarStlbNr
        End Get
        Set(value As String)
            mvarStlbNr = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property TextQuelle As String
        Get
            Return mvarTextQuelle
        End Get
        Set(value As String)
            mvarTextQuelle = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property QuellLB As String
        Get
            Return mvarQuellLB
        End Get
        Set(value As String)
            mvarQuellLB = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property StlbMonatJahr As String
        Get
            Return mvarStlbMonatJahr
        End Get
        Set(value As String)
            mvarStlbMonatJahr = value
        End Set
    End Property

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
    Public Property PosKZ As String
        Get
            Return mvarPosKZ
        End Get
        Set(value As String)
            mvarPosKZ = value
        End Set
    End Property
End Class

''' <summary>
''' ComClass turns these three GUIDs into the COM class, interface and event identifiers. COM
''' clients bind to them, so changing any of them breaks existing registrations and callers.
''' </summary>
<ComClass(clsApp.ClassId, clsApp.InterfaceId, clsApp.EventsId)> _
Public Class clsApp

#Region "Klasse"

#Region "ClassID, InterfaceID und EventsID"
    Public Const ClassId As String = "e0756e03-e61d-418f-93b8-8ad90e9e6542"
    Public Const InterfaceId As String = "a74b7dec-551b-455e-b8cf-174c7cb171a6"
    Public Const EventsId As String = "d62bcb7d-9c0b-42c5-a3ad-4554b316ce8d"
#End Region

#Region "Aktion bei Erstellung und Beendigung"
    ''' <summary>
    ''' COM activation needs a public parameterless constructor; this one only runs the base
    ''' constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns True on every call, whatever other processes are running.
    ''' </summary>
    Public ReadOnly Property PrevInstance() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Taken from the assembly's metadata at run time, so it follows the built assembly's name
    ''' rather than a fixed string.
    ''' </summary>
    Public ReadOnly Property EXEName() As String
        Get
            Return My.Application.Info.AssemblyName
        End Get
    End Property

    ''' <summary>
    ''' Returns the folder that holds the application's assembly, without a trailing file name.
    ''' </summary>
    Public ReadOnly Property Path() As String
        Get
            Return My.Application.Info.DirectoryPath
        End Get
    End Property
#End Region
End Class
