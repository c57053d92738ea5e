Namespace bpEleKat
''' <summary>
''' Base of every catalogue node. Overridable members here read as defaults and ignore writes, so
''' setting prices on a group or heading has no effect.
''' </summary>
<Serializable()> _
Public MustInherit Class ClassInnerItem : Inherits ClassInnerBasis : Implements IClassInnerItem

    Private _Nummer As String

    Private _Typ As String
    Private _Text As String '  Note: kann nicht Kurztext heißen.. macht Probleme
    Private _Hinweistext As String
    ''' <summary>
    ''' Starts as an empty string, unlike the other text fields here, which start as Nothing.
    ''' </summary>
    Private _Bereich As String = String.Empty

    ''' <summary>
    ''' Each subclass returns a fixed code for its node kind; ClassInnerElement returns
    ''' ClassGarlevikKz.Element.
    ''' </summary>
    Public MustOverride ReadOnly Property GarlevikKz As String

    ''' <summary>
    ''' After sorting, existing containers are flagged dirty so the new order gets saved. New and
    ''' deleted containers keep their state.
    ''' </summary>
    Public Sub SortChildrenByNummer()
        ' Sorts the list in place with ClassElementSorterByNumber. Only this level is reordered;
        ' grandchildren keep their order.
        Children.Sort(New ClassElementSorterByNumber)
        For Each TEMP As ClassContainer In Children
            ' Or evaluates both flags. A container that is new or marked deleted is left as it is,
            ' and every other one is flagged dirty.
            If Not (TEMP.IsNew Or TEMP.IsDeleted) Then TEMP.IsDirty = True

        Next


    End Sub

    ''' <summary>
    ''' Works like SortChildrenByNummer but depth-first: each level is sorted and flagged before the
    ''' recursion enters its children, so the whole subtree ends up ordered and marked for saving.
    ''' </summary>
    Public Sub SortChildrenByNummerDeep()
        Children.Sort(New ClassElementSorterByNumber)
        For Each TEMP As ClassContainer In Children
            If Not (TEMP.IsNew Or TEMP.IsDeleted) Then TEMP.IsDirty = True
            ' The recursion descends only where a container has children. It sorts each item's own
            ' child list.
            If TEMP.children IsNot Nothing Then TEMP.Item.SortChildrenByNummerDeep()

        Next

    End Sub

#Region "Properties"

    ''' <summary>
    ''' This marks dirty on every write, even when the value is unchanged.
    ''' </summary>
    Public Overridable Property Bereich() As String Implements IClassInnerItem.Bereich
        Get
            Return _Bereich
        End Get
        Set(ByVal value As String)
            _Bereich = value
            MarkDirty()
        End Set
    End Property

    ''' <summary>
    ''' Always reads as empty here and discards writes. ClassInnerElement stores a real value.
    ''' </summary>
    Public Overridable Property Datei1 As String Implements IClassInnerItem.Datei1
        Get
            Return String.Empty
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Overridable Property SortNumber() As Integer Implements IClassInnerItem.SortNumber
        Get
            ' Nothing in an Integer property returns 0, and in a Double 0.0. A String returns
            ' Nothing and a Date returns its minimum value.
            Return Nothing
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' Unlike the overridable members below, Hinweistext, Nummer, Kurztext and Typ cannot be
    ''' overridden and hold real values on every node kind.
    ''' </summary>
    Public Property Hinweistext As String Implements IClassInnerItem.Hinweistext
        Get
            Return _Hinweistext
        End Get
        Set(ByVal value As String)
            _Hinweistext = value
            MarkDirty()
        End Set
    End Property


    Public Property Nummer As String Implements IClassInnerItem.Nummer
        Get
            Return _Nummer
        End Get
        Set(ByVal value As String)
            _Nummer = value
            MarkDirty()
        End Set
    End Property

    ''' <summary>
    ''' Kuztext von Element.
    ''' Kurztext ist Langtext von Position!!!
    ''' </summary>
    Public Property Kurztext As String Implements IClassInnerItem.Kurztext
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
            MarkDirty()
        End Set
    End Property

    ''' <summary>
    ''' ClassInnerElement sets this in its constructor, so a new element starts with a Typ and an
    ''' early MarkDirty call.
    ''' </summary>
    Public Property Typ As String Implements IClassInnerItem.Typ
        Get
            Return _Typ
        End Get
        Set(ByVal value As String)
            _Typ = value
            MarkDirty()
        End Set
    End Property

#Region "Elemente und Positionen"

    ''' <summary>
    ''' On node kinds that do not override it, Faktor reads 0, so any code that multiplies by it
    ''' gets 0 for those nodes.
    ''' </summary>
    Public Overridable Property Faktor As Double Implements IClassInnerItem.Faktor
        Get
            Return Nothing
        End Get
        Set(ByVal value As Double)

        End Set
    End Property

    ''' <summary>
    ''' Reads Nothing, not an empty string, on node kinds that do not override it, so callers must
    ''' allow for Nothing.
    ''' </summary>
    Public Overridable Property Einheit As String Implements IClassInnerItem.Einheit
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    ''' <summary>
    ''' VonPreis, MittelPreis and BisPreis each read 0 by default; ClassInnerElement overrides all
    ''' three with stored fields.
    ''' </summary>
    Public Overridable Property VonPreis() As Double Implements IClassInnerItem.VonPreis
        Get
            Return Nothing
        End Get
        Set(ByVal value As Double)

        End Set
    End Property

    Public Overridable Property MittelPreis() As Double Implements IClassInnerItem.MittelPreis
        Get
            Return Nothing
        End Get
        Set(ByVal value As Double)

        End Set
    End Property

    Public Overridable Property BisPreis() As Double Implements IClassInnerItem.BisPreis
        Get
            Return Nothing
        End Get
        Set(ByVal value As Double)

        End Set
    End Property

    ''' <summary>
    ''' KG276 and KG276_2018 are separate values. Each reads Nothing here, and ClassInnerElement
    ''' stores each one independently.
    ''' </summary>
    Public Overridable Property KG276() As String Implements IClassInnerItem.KG276
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Overridable Property KG276_2018() As String Implements IClassInnerItem.KG276_2018
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Overridable Property KomplexBeschreibung() As String Implements IClassInnerItem.KomplexBeschreibung
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Overridable Property PreisHinweis() As String Implements IClassInnerItem.PreisHinweis
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property


    ''' <summary>
    ''' Reads 0 on node kinds that do not override it. ClassInnerElement replaces it with a value
    ''' computed from Preis and Faktor, which likewise ignores writes.
    ''' </summary>
    Public Overridable Property GesamtPreis As Double Implements IClassInnerItem.GesamtPreis
        Get
            Return Nothing
        End Get
        Set(ByVal value As Double)

        End Set
    End Property


    ''' <summary>
    ''' Reads 0 unless overridden. In ClassInnerElement it is stored for leaves and summed from the
    ''' children otherwise.
    ''' </summary>
    Public Overridable Property Preis As Double Implements IClassInnerItem.Preis
        Get
            Return Nothing
        End Get
        Set(ByVal value As Double)

        End Set
    End Property

    ''' <summary>
    ''' ClassInnerElement does not override this, so there too it reads Date's minimum value and
    ''' drops writes.
    ''' </summary>
    Public Overridable Property PreisDatum As Date Implements IClassInnerItem.PreisDatum
        Get
            Return Nothing
        End Get
        Set(ByVal value As Date)

        End Set
    End Property

    ''' <summary>
    ''' Reads 0 unless overridden. ClassInnerElement stores it but does not use it in GesamtPreis.
    ''' </summary>
    Public Overridable Property Menge As Double Implements IClassInnerItem.Menge
        Get
            Return Nothing
        End Get
        Set(ByVal value As Double)

        End Set
    End Property

#End Region


    ''' <summary>
    ''' Reads Nothing by default; ClassInnerElement stores a real value.
    ''' </summary>
    Public Overridable Property PosStatus() As String Implements IClassInnerItem.PosStatus
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property
#Region "StammInformationen Soweit nicht in Klasse Position Implementiert."
    ''' <summary>
    ''' The Stamm members read Nothing and discard writes here, and ClassInnerElement overrides none
    ''' of them either.
    ''' </summary>
    Public Overridable Property StammId As String Implements IClassInnerItem.StammId
        Get
            Return Nothing
        End Get
        Set(value As String)

        End Set
    End Property

    Public Overridable Property StammLB As String Implements IClassInnerItem.StammLB
        Get
            Return Nothing
        End Get
        Set(value As String)

        End Set
    End Property

    Public Overridable Property StammKey As String Implements IClassInnerItem.StammKey
        Get
            Return Nothing
        End Get
        Set(value As String)

        End Set
    End Property

    Public Overridable Property StammTextQuelle As String Implements IClassInnerItem.StammTextQuelle
        Get
            Return Nothing
        End Get
        Set(value As String)

        End Set
    End Property

    Public Overridable Property StammSelektionsNr As String Implements IClassInnerItem.StammSelektionsNr
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property

#End Region

    ''' <summary>
    ''' Reads 0 and ignores writes unless a subclass overrides it; ClassInnerElement does not.
    ''' </summary>
    Public Overridable Property ZeitWert As Double Implements IClassInnerItem.ZeitWert
        Get
            Return Nothing
        End Get
        Set(value As Double)

        End Set
    End Property

    ''' <summary>
    ''' Reads Nothing here. This class stores only Kurztext, so a node kind without an override has
    ''' no long text.
    ''' </summary>
    Public Overridable Property Langtext As String Implements IClassInnerItem.Langtext
        Get
            Return Nothing
        End Get
        Set(value As String)

        End Set
    End Property

    ''' <summary>
    ''' Reads 0 here. ClassInnerElement keeps the value in a Protected field and calls MarkDirty
    ''' when it is set.
    ''' </summary>
    Public Overridable Property Preisspalte As Integer Implements IClassInnerItem.Preisspalte
        Get
            Return Nothing
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property
#End Region

#Region "New"

    ''' <summary>
    ''' Items created by code count as new. The Boolean overload lets loaded items start as not new.
    ''' </summary>
    Public Sub New()
        ' Subclasses such as ClassInnerElement call this constructor implicitly, so they start as
        ' new too. The field is set directly, without MarkDirty.
        _isNew = True
    End Sub

    Public Sub New(ByVal istNeu As Boolean)
        ' Also sets the flag directly, with no MarkDirty call.
        _isNew = istNeu
    End Sub
#End Region

End Class
End Namespace
