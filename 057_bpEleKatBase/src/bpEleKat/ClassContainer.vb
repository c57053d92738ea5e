Namespace bpEleKat
''' <summary>
''' A node of the catalogue tree: it places one item (Item) under a parent item (ParentItem). Factor
''' (Menge), position status and sort number belong to this placement and are stored in table
''' ElementKatalog_Struktur; every other value is the item's, read and written through.
''' </summary>
<Serializable()>
Public Class ClassContainer : Inherits ClassContainerBasis : Implements IClassInnerItem
    ''' <summary>
    ''' Keeps the placement's own values (factor, position status, sort number) in its own fields
    ''' and forwards every item value to the wrapped ClassInnerItem. With no item, the forwarded
    ''' getters return the type's default and the setters drop the value. The Item setter keeps the
    ''' item's Containers list in step only once the container has a parent, which
    ''' ClassInnerBasis.Insert gives it while also registering it with its item. SortNumber is read
    ''' from the container's place in the parent's Children. GesamtPreis combines the item's Preis
    ''' with this placement's Faktor and status, so one item can carry different totals under
    ''' different parents.
    ''' </summary>
    Private _ParentItem As ClassInnerItem
    ''' <summary>
    ''' A new placement counts one of the item until a factor is set.
    ''' </summary>
    Private _Faktor As Double = 1
    Private _PosStatus As String = ClassPosstatus.Normalposition
    Private _SortNumber As Integer
    ''' <summary>
    ''' Starts True, so MarkDirty has no effect while a container is built or loaded; it must be set
    ''' False after the first save for later edits to flag IsDirty.
    ''' </summary>
    Private _isNew As Boolean = True
    Private _isDirty As Boolean
    Private _isDeleted As Boolean
    ''' <summary>
    ''' Unlike the item's flag, nothing in this class reads it; it is only stored for callers.
    ''' </summary>
    Private _isLoadedComplete As Boolean = True

    ''' <summary>
    ''' A container that stands in the tree moves from the old item's containers to the new one's.
    ''' </summary>
    Public Overrides Property Item As ClassInnerItem
        Get
            Return _Item
        End Get
        Set(value As ClassInnerItem)
            ' A container outside the tree is kept out of every item's Containers list; Insert
            ' registers it when it is placed. The old item loses it before the new one gains it.
            ' The Contains check keeps it from being listed twice when the same item is set again.
            If _ParentItem IsNot Nothing Then
                If _Item IsNot Nothing Then _Item.Containers.Remove(Me)
                If value IsNot Nothing AndAlso Not value.Containers.Contains(Me) Then value.Containers.Add(Me)
            End If
            _Item = value
        End Set
    End Property

    Public Property ParentItem As ClassInnerItem
        Get
            Return _ParentItem
        End Get
        Friend Set(value As ClassInnerItem)
            _ParentItem = value
        End Set
    End Property

    Public ReadOnly Property Children As List(Of ClassContainer)
        Get
            ' These are the item's own children, shared by every container of that item, so a
            ' child added through one placement shows under all of them.
            If _Item Is Nothing Then Return Nothing
            Return _Item.Children
        End Get
    End Property

    Public Property IsNew As Boolean
        Get
            Return _isNew
        End Get
        Set(value As Boolean)
            _isNew = value
        End Set
    End Property

    Public Property IsDirty As Boolean
        Get
            Return _isDirty
        End Get
        Set(value As Boolean)
            _isDirty = value
        End Set
    End Property

    Public Property IsDeleted As Boolean
        Get
            Return _isDeleted
        End Get
        Set(value As Boolean)
            _isDeleted = value
        End Set
    End Property

    Public Property isLoadedComplete As Boolean
        Get
            Return _isLoadedComplete
        End Get
        Set(value As Boolean)
            _isLoadedComplete = value
        End Set
    End Property

    ''' <summary>
    ''' Marks only this container's flags; values forwarded to the item do not pass through here.
    ''' </summary>
    Private Sub MarkDirty()
        If Not _isNew Then _isDirty = True
    End Sub

#Region "Values of this placement"
    ''' <summary>
    ''' How many of the item its parent holds.
    ''' </summary>
    Public Property Faktor As Double Implements IClassInnerItem.Faktor
        Get
            Return _Faktor
        End Get
        Set(value As Double)
            _Faktor = value
            ' Menge writes through this setter, so changing the quantity marks the placement dirty
            ' the same way.
            MarkDirty()
        End Set
    End Property

    ''' <summary>
    ''' The quantity of the item in its parent: the factor under another name.
    ''' </summary>
    Public Property Menge As Double Implements IClassInnerItem.Menge
        Get
            Return Faktor
        End Get
        Set(value As Double)
            Faktor = value
        End Set
    End Property

    Public Property PosStatus As String Implements IClassInnerItem.PosStatus
        Get
            Return _PosStatus
        End Get
        Set(value As String)
            _PosStatus = value
            MarkDirty()
        End Set
    End Property

    ''' <summary>
    ''' The place among the parent's children, counted from 1; a container outside the tree keeps the
    ''' number set last.
    ''' </summary>
    Public Property SortNumber As Integer Implements IClassInnerItem.SortNumber
        Get
            ' Inside the tree the number is the live list position. For example, the third entry
            ' of the parent's Children has idx 2 and yields 3. Reordering Children therefore
            ' renumbers every sibling, and the setter's value is ignored.
            If _ParentItem IsNot Nothing Then
                Dim idx As Integer = _ParentItem.Children.IndexOf(Me)
                ' IndexOf gives -1 when the parent does not list this container, and the stored
                ' number is used.
                If idx >= 0 Then Return idx + 1
            End If
            Return _SortNumber
        End Get
        Set(value As Integer)
            ' Only stored; it shows only while the container is not found among a parent's
            ' children.
            _SortNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Price times factor, rounded to cents; an eventual or alternative position adds nothing to its
    ''' parent. Writes are ignored.
    ''' </summary>
    Public Property GesamtPreis As Double Implements IClassInnerItem.GesamtPreis
        Get
            ' Eventual and alternative positions give 0, whatever price or factor they carry.
            If _PosStatus = ClassPosstatus.Eventualposition Or _PosStatus = ClassPosstatus.Alternativposition Then Return 0
            ' Rounding runs on Decimal to two places with halves away from zero. For example,
            ' Preis 0.125 with Faktor 1 gives 0.13, and Preis 12.345 with Faktor 2 gives 24.69. A
            ' product outside Decimal's range makes New Decimal throw an OverflowException.
            Return Convert.ToDouble(Math.Round(New Decimal(Preis * _Faktor), 2, MidpointRounding.AwayFromZero))
        End Get
        Set(value As Double)
        End Set
    End Property
#End Region

#Region "Values of the item"
    ''' <summary>
    ''' The Nummer and every property after it belong to the item. A change made through any of its
    ''' containers shows in all other placements of the same item. It does not mark this container
    ''' dirty.
    ''' </summary>
    Public Property Nummer As String Implements IClassInnerItem.Nummer
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.Nummer
        End Get
        Set(value As String)
            ' Without an item the value is discarded, so set Item before copying values in.
            If _Item IsNot Nothing Then _Item.Nummer = value
        End Set
    End Property

    Public Property Kurztext As String Implements IClassInnerItem.Kurztext
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.Kurztext
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.Kurztext = value
        End Set
    End Property

    Public Property Typ As String Implements IClassInnerItem.Typ
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.Typ
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.Typ = value
        End Set
    End Property

    Public Property Hinweistext As String Implements IClassInnerItem.Hinweistext
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.Hinweistext
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.Hinweistext = value
        End Set
    End Property

    Public Property Langtext As String Implements IClassInnerItem.Langtext
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.Langtext
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.Langtext = value
        End Set
    End Property

    Public Property KomplexBeschreibung As String Implements IClassInnerItem.KomplexBeschreibung
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.KomplexBeschreibung
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.KomplexBeschreibung = value
        End Set
    End Property

    Public Property PreisHinweis As String Implements IClassInnerItem.PreisHinweis
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.PreisHinweis
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.PreisHinweis = value
        End Set
    End Property

    Public Property Einheit As String Implements IClassInnerItem.Einheit
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.Einheit
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.Einheit = value
        End Set
    End Property

    Public Property Preis As Double Implements IClassInnerItem.Preis
        Get
            ' Nothing in a Double property yields 0, so a missing item reads as a price of 0, and
            ' GesamtPreis then gives 0 for any factor.
            If _Item Is Nothing Then Return Nothing
            Return _Item.Preis
        End Get
        Set(value As Double)
            If _Item IsNot Nothing Then _Item.Preis = value
        End Set
    End Property

    Public Property Preisspalte As Integer Implements IClassInnerItem.Preisspalte
        Get
            ' Returns 0 without an item, which cannot be told apart from a real price column 0.
            If _Item Is Nothing Then Return Nothing
            Return _Item.Preisspalte
        End Get
        Set(value As Integer)
            If _Item IsNot Nothing Then _Item.Preisspalte = value
        End Set
    End Property

    Public Property PreisDatum As Date Implements IClassInnerItem.PreisDatum
        Get
            ' Without an item this is the default Date value, not an empty date.
            If _Item Is Nothing Then Return Nothing
            Return _Item.PreisDatum
        End Get
        Set(value As Date)
            If _Item IsNot Nothing Then _Item.PreisDatum = value
        End Set
    End Property

    Public Property VonPreis As Double Implements IClassInnerItem.VonPreis
        Get
            ' VonPreis, MittelPreis and BisPreis are forwarded independently; nothing here keeps
            ' them ordered or ties them to Preis.
            If _Item Is Nothing Then Return Nothing
            Return _Item.VonPreis
        End Get
        Set(value As Double)
            If _Item IsNot Nothing Then _Item.VonPreis = value
        End Set
    End Property

    Public Property MittelPreis As Double Implements IClassInnerItem.MittelPreis
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.MittelPreis
        End Get
        Set(value As Double)
            If _Item IsNot Nothing Then _Item.MittelPreis = value
        End Set
    End Property

    Public Property BisPreis As Double Implements IClassInnerItem.BisPreis
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.BisPreis
        End Get
        Set(value As Double)
            If _Item IsNot Nothing Then _Item.BisPreis = value
        End Set
    End Property

    Public Property KG276 As String Implements IClassInnerItem.KG276
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.KG276
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.KG276 = value
        End Set
    End Property

    Public Property KG276_2018 As String Implements IClassInnerItem.KG276_2018
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.KG276_2018
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.KG276_2018 = value
        End Set
    End Property

    Public Property Datei1 As String Implements IClassInnerItem.Datei1
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.Datei1
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.Datei1 = value
        End Set
    End Property

    Public Property Bereich As String Implements IClassInnerItem.Bereich
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.Bereich
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.Bereich = value
        End Set
    End Property

    ''' <summary>
    ''' The Stamm values pass straight through like the rest; this class neither checks nor derives
    ''' them.
    ''' </summary>
    Public Property StammId As String Implements IClassInnerItem.StammId
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.StammId
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.StammId = value
        End Set
    End Property

    Public Property StammLB As String Implements IClassInnerItem.StammLB
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.StammLB
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.StammLB = value
        End Set
    End Property

    Public Property StammKey As String Implements IClassInnerItem.StammKey
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.StammKey
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.StammKey = value
        End Set
    End Property

    Public Property StammTextQuelle As String Implements IClassInnerItem.StammTextQuelle
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.StammTextQuelle
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.StammTextQuelle = value
        End Set
    End Property

    Public Property StammSelektionsNr As String Implements IClassInnerItem.StammSelektionsNr
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.StammSelektionsNr
        End Get
        Set(value As String)
            If _Item IsNot Nothing Then _Item.StammSelektionsNr = value
        End Set
    End Property

    ''' <summary>
    ''' Like the other numbers, a missing item reads as 0.
    ''' </summary>
    Public Property ZeitWert As Double Implements IClassInnerItem.ZeitWert
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.ZeitWert
        End Get
        Set(value As Double)
            If _Item IsNot Nothing Then _Item.ZeitWert = value
        End Set
    End Property
#End Region
End Class
End Namespace
