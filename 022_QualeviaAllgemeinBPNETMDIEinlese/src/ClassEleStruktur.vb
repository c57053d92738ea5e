Option Explicit On
Option Strict On

''' <summary>
''' A node of the item tree that places an element: quantity ([MENGE]) and factor ([FAKTOR]) belong to
''' this place, unit, prices and texts to the element, which may stand at several places.
''' </summary>
Public Class ClassEleStruktur
    Inherits ClassEleItemStruktur
    Implements IClassElement

    ''' <summary>
    ''' Narrows the inherited Element to ClassElement without a second field: both properties read
    ''' and write the one base value, so an item set through the base property is seen here too.
    ''' Element must be set before any forwarded property below is used, or they throw.
    ''' </summary>
    Public Shadows Property Element As ClassElement
        Get
            ' CType throws InvalidCastException if the base value is a ClassEleItem that is not a
            ' ClassElement; Nothing passes through as Nothing.
            Return CType(MyBase.Element, ClassElement)
        End Get
        Set(value As ClassElement)
            MyBase.Element = value
        End Set
    End Property

    ''' <summary>
    ''' Menge and Faktor are stored on this node and never forwarded, so the element's own Menge and
    ''' Faktor stay untouched; one element placed twice can carry quantity 3 at one place and 5 at
    ''' the other.
    ''' </summary>
    Public Property Menge As Double Implements IClassElement.Menge
    Public Property Faktor As Double Implements IClassElement.Faktor

    ''' <summary>
    ''' From here on every property forwards to Element, so a write through one node changes what
    ''' every node sharing that element shows.
    ''' </summary>
    Public Property Einheit As String Implements IClassElement.Einheit
        Get
            Return Element.Einheit
        End Get
        Set(value As String)
            Element.Einheit = value
        End Set
    End Property

    Public Property VonPreis As Double Implements IClassElement.VonPreis
        Get
            Return Element.VonPreis
        End Get
        Set(value As Double)
            Element.VonPreis = value
        End Set
    End Property

    Public Property MittelPreis As Double Implements IClassElement.MittelPreis
        Get
            Return Element.MittelPreis
        End Get
        Set(value As Double)
            Element.MittelPreis = value
        End Set
    End Property

    Public Property BisPreis As Double Implements IClassElement.BisPreis
        Get
            Return Element.BisPreis
        End Get
        Set(value As Double)
            Element.BisPreis = value
        End Set
    End Property

    Public Property KG276 As String Implements IClassElement.KG276
        Get
            Return Element.KG276
        End Get
        Set(value As String)
            Element.KG276 = value
        End Set
    End Property

    Public Property KomplexBeschreibung As String Implements IClassElement.KomplexBeschreibung
        Get
            Return Element.KomplexBeschreibung
        End Get
        Set(value As String)
            Element.KomplexBeschreibung = value
        End Set
    End Property

    Public Property PreisHinweis As String Implements IClassElement.PreisHinweis
        Get
            Return Element.PreisHinweis
        End Get
        Set(value As String)
            Element.PreisHinweis = value
        End Set
    End Property

    ''' <summary>
    ''' GesamtPreis comes from the element as stored; it is not derived here from this node's Menge
    ''' or Faktor.
    ''' </summary>
    Public Property GesamtPreis As Double Implements IClassElement.GesamtPreis
        Get
            Return Element.GesamtPreis
        End Get
        Set(value As Double)
            Element.GesamtPreis = value
        End Set
    End Property

    Public Property Preis As Double Implements IClassElement.Preis
        Get
            Return Element.Preis
        End Get
        Set(value As Double)
            Element.Preis = value
        End Set
    End Property

    Public Property Langtext As String Implements IClassElement.Langtext
        Get
            Return Element.Langtext
        End Get
        Set(value As String)
            Element.Langtext = value
        End Set
    End Property
End Class
