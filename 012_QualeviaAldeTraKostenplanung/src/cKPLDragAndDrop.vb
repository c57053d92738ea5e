' Carries the data of one drag-and-drop operation in the cost planning as an XML-serializable
' object: an application GUID, two integer IDs and five strings that describe the dragged details.
' Each value sits in a private backing field behind a public property, and each property is
' serialized as an unqualified child element. clsKPLDragAndDrop holds these objects in its Items
' array under the element name "KPLDragAndDrop". Instances come either from XmlSerializer, through
' the parameterless constructor and the property setters, or from the full constructor in one
' step.
Imports System.Xml.Serialization

''' <summary>
''' AnonymousType:=True keeps this class from appearing as a named type in a generated schema, so
''' only the element that wraps it carries a name.
''' </summary>
<XmlType(AnonymousType:=True)>
<Serializable()>
Public Class cKPLDragAndDrop

    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor to create instances during
    ''' deserialization; the fields stay at Nothing and 0 until the setters run.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Copies each parameter into its backing field in the order given, with no checks, so Nothing
    ''' strings and any integer values pass through unchanged.
    ''' </summary>
    Public Sub New(ByVal parAppGUID As String, ByVal parProID As Integer, ByVal parKoID As Integer, ByVal parNachLBoderDIN As String, ByVal parFirstDetailKennung As String, ByVal parFirstDetailFRENRTyp As String, ByVal parFirstDetailELENRTyp As String, ByVal parDetailIDList As String)
        MyBase.New()
        mvarAppGUID = parAppGUID
        mvarProID = parProID
        mvarKoID = parKoID
        mvarNachLBoderDIN = parNachLBoderDIN
        mvarFirstDetailKennung = parFirstDetailKennung
        mvarFirstDetailFRENRTyp = parFirstDetailFRENRTyp
        mvarFirstDetailELENRTyp = parFirstDetailELENRTyp
        mvarDetailIDList = parDetailIDList
    End Sub

    Private mvarAppGUID As String

    ''' <summary>
    ''' Unqualified form writes the element without a namespace prefix; every other property here
    ''' uses the same setting, so the whole payload stays in one form.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property AppGUID() As String
        Get
            Return Me.mvarAppGUID
        End Get
        Set(ByVal Value As String)
            Me.mvarAppGUID = Value
        End Set
    End Property
    Private mvarProID As Integer

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property ProID() As Integer
        Get
            Return Me.mvarProID
        End Get
        Set(ByVal Value As Integer)
            Me.mvarProID = Value
        End Set
    End Property
    Private mvarKoID As Integer

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property KoID() As Integer
        Get
            Return Me.mvarKoID
        End Get
        Set(ByVal Value As Integer)
            Me.mvarKoID = Value
        End Set
    End Property
    Private mvarNachLBoderDIN As String

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property NachLBoderDIN() As String
        Get
            Return Me.mvarNachLBoderDIN
        End Get
        Set(ByVal Value As String)
            Me.mvarNachLBoderDIN = Value
        End Set
    End Property
    Private mvarFirstDetailKennung As String

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property FirstDetailKennung() As String
        Get
            Return Me.mvarFirstDetailKennung
        End Get
        Set(ByVal Value As String)
            Me.mvarFirstDetailKennung = Value
        End Set
    End Property
    Private mvarFirstDetailFRENRTyp As String

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property FirstDetailFRENRTyp() As String
        Get
            Return Me.mvarFirstDetailFRENRTyp
        End Get
        Set(ByVal Value As String)
            Me.mvarFirstDetailFRENRTyp = Value
        End Set
    End Property
    Private mvarFirstDetailELENRTyp As String

    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property FirstDetailELENRTyp() As String
        Get
            Return Me.mvarFirstDetailELENRTyp
        End Get
        Set(ByVal Value As String)
            Me.mvarFirstDetailELENRTyp = Value
        End Set
    End Property
    Private mvarDetailIDList As String

    ''' <summary>
    ''' The list is kept as a single string and is never split or parsed here, so any format inside
    ''' it is left to the code that reads it.
    ''' </summary>
    <XmlElement(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property DetailIDList() As String
        Get
            Return Me.mvarDetailIDList
        End Get
        Set(ByVal Value As String)
            Me.mvarDetailIDList = Value
        End Set
    End Property
End Class
