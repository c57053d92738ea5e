Imports bpEleKatDB
Namespace bpEleKat
''' <summary>
''' Element node. It holds prices, unit, factor and notes, and its price can be derived from its
''' children.
''' </summary>
<Serializable()> _
Public Class ClassInnerElement : Inherits ClassInnerItem
    ''' <summary>
    ''' The three price-range fields are stored and returned exactly as set. Nothing here checks
    ''' that VonPreis ≤ MittelPreis ≤ BisPreis, and none of them feeds into Preis or GesamtPreis.
    ''' </summary>
    Private _VonPreis As Double
    Private _MittelPreis As Double
    Private _BisPreis As Double
    ''' <summary>
    ''' Holds the price set through Preis while the element has no children. Once it has children,
    ''' every read of Preis replaces this field with the sum of their GesamtPreis, so a value set
    ''' earlier is lost.
    ''' </summary>
    Private _Preis As Double
    Private _Einheit As String
    Private _PreisHinweis As String
    Private _KG276 As String
    Private _KG276_2018 As String
    Private _KomplexBeschreibung As String
    Private _Faktor As Double
    Private _Menge As Double
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so Datei1 reads as empty until a value is
    ''' set.
    ''' </summary>
    Private _Datei1 As String = String.Empty

    ''' <summary>
    ''' Protected, so derived classes can write it directly, skipping the property and therefore
    ''' MarkDirty.
    ''' </summary>
    Protected _Preisspalte As Integer

    Private _SiradosID As String
    Private _PosStatus As String


    ''' <summary>
    ''' Each setter in this class stores the value and then calls MarkDirty, whether or not the
    ''' value changed. Faktor also feeds GesamtPreis, so a change shows up on the next read.
    ''' </summary>
    Public Overrides Property Faktor() As Double
        Get
            Return _Faktor
        End Get
        Set(ByVal value As Double)
            _Faktor = value
            MarkDirty()
        End Set
    End Property

    Public Overrides Property Einheit() As String
        Get
            Return _Einheit
        End Get
        Set(ByVal value As String)
            _Einheit = value
            MarkDirty()
        End Set
    End Property

    Public Overrides Property VonPreis() As Double
        Get
            Return _VonPreis
        End Get
        Set(ByVal value As Double)
            _VonPreis = value
            MarkDirty()
        End Set
    End Property
    Public Overrides Property MittelPreis() As Double
        Get
            Return _MittelPreis
        End Get
        Set(ByVal value As Double)
            _MittelPreis = value
            MarkDirty()
        End Set
    End Property
    Public Overrides Property BisPreis() As Double
        Get
            Return _BisPreis
        End Get
        Set(ByVal value As Double)
            _BisPreis = value
            MarkDirty()
        End Set
    End Property

    Public Overrides Property KG276 As String
        Get
            Return _KG276
        End Get
        Set(ByVal value As String)
            _KG276 = value
            MarkDirty()
        End Set
    End Property

    Public Overrides Property KG276_2018 As String
        Get
            Return _KG276_2018
        End Get
        Set(ByVal value As String)
            _KG276_2018 = value
            MarkDirty()
        End Set
    End Property

    Public Overrides Property KomplexBeschreibung() As String
        Get
            Return _KomplexBeschreibung
        End Get
        Set(ByVal value As String)
            _KomplexBeschreibung = value
            MarkDirty()
        End Set
    End Property


    Public Overrides Property PreisHinweis() As String
        Get
            Return _PreisHinweis
        End Get
        Set(ByVal value As String)
            _PreisHinweis = value
            MarkDirty()
        End Set
    End Property


    ''' <summary>
    ''' The getter reads Preis rather than _Preis. An element with children therefore gets its total
    ''' from them, and a nested tree is summed bottom-up on each read.
    ''' </summary>
    Public Overrides Property GesamtPreis As Double

        Get
            ' Computed on every read as Preis × Faktor, rounded to 2 decimals away from zero.
            ' Writes are ignored. E.g. Preis 10.125, Faktor 1 gives 10.13. New Decimal throws
            ' OverflowException for values outside the decimal range.
            Return Convert.ToDouble(Math.Round(New Decimal(Preis * _Faktor), 2, MidpointRounding.AwayFromZero))

        End Get

        Set(ByVal value As Double)
        End Set
    End Property

    Public Overrides Property Preis As Double

        Get
            ' With children, every read recomputes Preis as the sum of their GesamtPreis and
            ' overwrites the stored value. A set price only counts while there are no children.
            ' E.g. children 10.50 and 4.25 give 14.75.
            If Children.Count = 0 Then
                Return _Preis
            Else
                ' The field doubles as the accumulator, so it must be reset first. Without the
                ' reset, the previous sum would be added again on every read.
                _Preis = 0
                For Each item As ClassContainer In Children
                    _Preis += item.GesamtPreis
                Next
                ' Only the returned value is rounded, while _Preis keeps the raw Double sum. For
                ' example, children of 0.1 and 0.2 leave 0.30000000000000004 in _Preis and return
                ' 0.3. The getter overwrites _Preis without calling MarkDirty.
                Return Convert.ToDouble(Math.Round(New Decimal(_Preis), 2, MidpointRounding.AwayFromZero))
            End If
        End Get

        Set(ByVal value As Double)
            _Preis = value
            ' On an element with children, the next read overwrites the stored value, yet the
            ' write still calls MarkDirty.
            MarkDirty()

        End Set
    End Property

    Public Overrides Property Menge() As Double
        Get
            Return _Menge
        End Get
        Set(ByVal value As Double)
            _Menge = value
            MarkDirty()
        End Set
    End Property
    Public Overrides ReadOnly Property GarlevikKz() As String
        Get
            ' A fixed code for this node kind, independent of Typ.
            Return ClassGarlevikKz.Element
        End Get
    End Property

    Public Overrides Property Datei1 As String
        Get
            Return _Datei1
        End Get
        Set(ByVal value As String)
            _Datei1 = value
            MarkDirty()
        End Set
    End Property

    Public Overrides Property PosStatus() As String
        Get
            Return _PosStatus
        End Get
        Set(ByVal value As String)
            _PosStatus = value
            MarkDirty()
        End Set
    End Property

    Public Overrides Property Preisspalte As Integer
        Get
            Return _Preisspalte
        End Get
        Set(ByVal value As Integer)
            _Preisspalte = value
            MarkDirty()
        End Set
    End Property

    ''' <summary>
    ''' Declared only here, with no Overrides or Implements, so code holding a ClassInnerItem must
    ''' cast to ClassInnerElement to reach it.
    ''' </summary>
    Public Property SiradosId As String
        Get
            Return _SiradosID
        End Get
        Set(value As String)
            _SiradosID = value
            MarkDirty()
        End Set
    End Property


    ''' <summary>
    ''' Typ is only a default here. The hierarchy import overwrites it with the record's type.
    ''' </summary>
    Public Sub New()
        ' The base parameterless constructor runs first and sets the item as new. This assignment
        ' then goes through the Typ setter and so also calls MarkDirty.
        Typ = ClassElementTyp.Element
    End Sub
End Class
End Namespace
