' Wraps the price data of the SBOServiceDienst service in COM-visible classes and converts it
' back. A TBPSBOPrice holds region data, a time value and one TBPSBOUnitPrice, which holds an
' amount and an ordered list of price parts. Incoming data flows through the Friend constructors:
' the price builds its unit price, and the unit price turns each service part into the matching
' subclass through TBPSBOPricePart.ToBPSBOPricePart. Each part subclass converts itself back to
' its own service type through ToSBOPricePart.
Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.None)> _
<ComDefaultInterface(GetType(IBPSBOPricePart))> _
<Guid("88AFFA53-6758-312A-AB72-22A32AA15E83")> _
Public MustInherit Class TBPSBOPricePart
    Implements IBPSBOPricePart

    ''' <summary>
    ''' Holds the amount for every part subclass; the subclasses' Value properties read and write it
    ''' through MyBase, so both names always see the same number.
    ''' </summary>
    Private _Value As Double
    Protected Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Supplies the label that ToString puts in front of the amount, so each subclass decides its
    ''' own prefix.
    ''' </summary>
    MustOverride Function GetTypeToString() As String

    Property Value As Double
        Get
            Return Me._Value
        End Get
        Set(value As Double)
            Me._Value = value
        End Set
    End Property

    ''' <summary>
    ''' Each subclass builds a fresh service object of its own kind with the same Value, which
    ''' reverses ToBPSBOPricePart.
    ''' </summary>
    Friend MustOverride Function ToSBOPricePart() As bp_SBOClientLibrary.SBOServiceDienst.SBOPricePart

    ''' <summary>
    ''' Picks the wrapper by the runtime type of the service object: Select Case True runs the first
    ''' Case whose TypeOf test is true. Any other type, and Nothing, fall to Case Else and return
    ''' Nothing, which the caller receives unchanged.
    ''' </summary>
    Friend Shared Function ToBPSBOPricePart(AData As SBOServiceDienst.SBOPricePart) As TBPSBOPricePart
        Select Case True
            Case TypeOf AData Is SBOServiceDienst.SBOPricePartEquipment
                Return New TBPSBOPricePartEquipment(DirectCast(AData, SBOServiceDienst.SBOPricePartEquipment))
            Case TypeOf AData Is SBOServiceDienst.SBOPricePartWage
                Return New TBPSBOPricePartWage(DirectCast(AData, SBOServiceDienst.SBOPricePartWage))
            Case TypeOf AData Is SBOServiceDienst.SBOPricePartOther
                Return New TBPSBOPricePartOther(DirectCast(AData, SBOServiceDienst.SBOPricePartOther))
            Case TypeOf AData Is SBOServiceDienst.SBOPricePartMaterial
                Return New TBPSBOPricePartMaterial(DirectCast(AData, SBOServiceDienst.SBOPricePartMaterial))
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Joins label and amount with no extra space, e.g. a wage part of 12.5 gives "Lohn: 12.5";
    ''' Double.ToString follows the current culture, so the decimal separator can differ.
    ''' </summary>
    Public Overrides Function ToString() As String Implements IBPSBOPricePart.ToString
        Return Me.GetTypeToString + Me.Value.ToString
    End Function

End Class

''' <summary>
''' Equipment part; the private parameterless constructor leaves the Friend constructor from service
''' data as the only way to create one from outside the class.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ComDefaultInterface(GetType(IBPSBOPricePartEquipment))> _
<Guid("71081E3F-58AF-38E6-BBAC-31889DF44003")> _
Public Class TBPSBOPricePartEquipment
    Inherits TBPSBOPricePart
    Implements IBPSBOPricePartEquipment

    Private Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Copies only the amount; the service object is not kept, so later changes to it do not reach
    ''' this part.
    ''' </summary>
    Friend Sub New(ByVal AData As SBOServiceDienst.SBOPricePartEquipment)
        Me.New()
        Me.Value = AData.Value
    End Sub

    ''' <summary>
    ''' Overloads hides the base Value by name so the property can implement
    ''' IBPSBOPricePartEquipment.Value, while the number stays in the base field.
    ''' </summary>
    Overloads Property Value As Double Implements IBPSBOPricePartEquipment.Value
        Get
            Return MyBase.Value
        End Get
        Set(value As Double)
            MyBase.Value = value
        End Set
    End Property

    Friend Overrides Function ToSBOPricePart() As SBOServiceDienst.SBOPricePart
        Dim retVal As New SBOServiceDienst.SBOPricePartEquipment()
        retVal.Value = Me.Value
        Return retVal
    End Function

    Public Overrides Function GetTypeToString() As String
        Return "Gerät: "
    End Function

End Class

''' <summary>
''' Wage part; it is built and converted like the equipment part and differs only in service type
''' and label.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ComDefaultInterface(GetType(IBPSBOPricePartWage))> _
<Guid("67B9AACF-D09E-362D-87C4-D81ED5B00065")> _
Public Class TBPSBOPricePartWage
    Inherits TBPSBOPricePart
    Implements IBPSBOPricePartWage

    Private Sub New()
        MyBase.New()
    End Sub

    Friend Sub New(ByVal AData As SBOServiceDienst.SBOPricePartWage)
        Me.New()
        Me.Value = AData.Value
    End Sub

    Overloads Property Value As Double Implements IBPSBOPricePartWage.Value
        Get
            Return MyBase.Value
        End Get
        Set(value As Double)
            MyBase.Value = value
        End Set
    End Property

    Friend Overrides Function ToSBOPricePart() As SBOServiceDienst.SBOPricePart
        Dim retVal As New SBOServiceDienst.SBOPricePartWage()
        retVal.Value = Me.Value
        Return retVal
    End Function

    Public Overrides Function GetTypeToString() As String
        Return "Lohn: "
    End Function

End Class

''' <summary>
''' Part for other costs, with the same construction and conversion as the equipment part.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ComDefaultInterface(GetType(IBPSBOPricePartOther))> _
<Guid("D601A83E-E738-3B7C-8F2B-8371ACD435DD")> _
Public Class TBPSBOPricePartOther
    Inherits TBPSBOPricePart
    Implements IBPSBOPricePartOther

    Private Sub New()
        MyBase.New()
    End Sub

    Friend Sub New(ByVal AData As SBOServiceDienst.SBOPricePartOther)
        Me.New()
        Me.Value = AData.Value
    End Sub

    Overloads Property Value As Double Implements IBPSBOPricePartOther.Value
        Get
            Return MyBase.Value
        End Get
        Set(value As Double)
            MyBase.Value = value
        End Set
    End Property

    Friend Overrides Function ToSBOPricePart() As SBOServiceDienst.SBOPricePart
        Dim retVal As New SBOServiceDienst.SBOPricePartOther()
        retVal.Value = Me.Value
        Return retVal
    End Function

    Public Overrides Function GetTypeToString() As String
        Return "sonstiges: "
    End Function

End Class

''' <summary>
''' Material part, with the same construction and conversion as the equipment part.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ComDefaultInterface(GetType(IBPSBOPricePartMaterial))> _
<Guid("40A9940C-CF95-3B37-BD78-3391ED41735F")> _
Public Class TBPSBOPricePartMaterial
    Inherits TBPSBOPricePart
    Implements IBPSBOPricePartMaterial

    Private Sub New()
        MyBase.New()
    End Sub

    Friend Sub New(ByVal AData As SBOServiceDienst.SBOPricePartMaterial)
        Me.New()
        Me.Value = AData.Value
    End Sub

    Overloads Property Value As Double Implements IBPSBOPricePartMaterial.Value
        Get
            Return MyBase.Value
        End Get
        Set(value As Double)
            MyBase.Value = value
        End Set
    End Property

    Friend Overrides Function ToSBOPricePart() As SBOServiceDienst.SBOPricePart
        Dim retVal As New SBOServiceDienst.SBOPricePartMaterial()
        retVal.Value = Me.Value
        Return retVal
    End Function

    Public Overrides Function GetTypeToString() As String
        Return "Material: "
    End Function

End Class

''' <summary>
''' Holds a unit price amount and its parts. Value is stored on its own and is not computed from the
''' parts, so changing the list leaves it as it was.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ComDefaultInterface(GetType(IBPSBOUnitPrice))> _
<Guid("7FD6E855-64AC-3D88-A571-E2C1B43FAC66")> _
Public Class TBPSBOUnitPrice
    Implements IBPSBOUnitPrice

    ''' <summary>
    ''' Kept in insertion order; the service constructor, AddPricePartItem and the PriceParts setter
    ''' all append.
    ''' </summary>
    Private _PriceParts As New List(Of TBPSBOPricePart)
    Private _Value As Double

    Friend Sub New()
        MyBase.New()
    End Sub

    Friend Sub New(AData As SBOServiceDienst.SBOUnitPrice)
        Me.New()
        Me._Value = AData.Value
        ' Converts the service parts one by one in their original order; whatever ToBPSBOPricePart
        ' returns is added, including Nothing for a type it does not handle.
        For Each x As SBOServiceDienst.SBOPricePart In AData.PriceParts
            Me._PriceParts.Add(TBPSBOPricePart.ToBPSBOPricePart(x))
        Next
    End Sub

    Property Value As Double Implements IBPSBOUnitPrice.Value
        Get
            Return Me._Value
        End Get
        Set(value As Double)
            Me._Value = value
        End Set
    End Property

    ''' <summary>
    ''' Only TBPSBOPricePart instances are accepted: DirectCast throws InvalidCastException for any
    ''' other IBPSBOPricePart implementation. The result is the new count, so the first item added
    ''' to an empty list returns 1.
    ''' </summary>
    Function AddPricePartItem(AItem As IBPSBOPricePart) As Integer Implements IBPSBOUnitPrice.AddPricePartItem
        Me._PriceParts.Add(DirectCast(AItem, TBPSBOPricePart))
        Return Me._PriceParts.Count
    End Function

    Sub ClearPriceParts() Implements IBPSBOUnitPrice.ClearPriceParts
        Me._PriceParts.Clear()
    End Sub

    ''' <summary>
    ''' Zero-based index; a value outside 0 to PricePartsCount - 1 throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    ReadOnly Property PricePartItem(Index As Integer) As IBPSBOPricePart
        Get
            Return Me._PriceParts(Index)
        End Get
    End Property

    ''' <summary>
    ''' The getter returns a new array, so editing that array does not change this unit price; the
    ''' setter clears the list and then adds every element, so it replaces the parts instead of
    ''' merging them.
    ''' </summary>
    Property PriceParts() As IBPSBOPricePart() Implements IBPSBOUnitPrice.PriceParts
        Get
            Return Me._PriceParts.ToArray
        End Get
        Set(value As IBPSBOPricePart())
            Me._PriceParts.Clear()
            For idx As Integer = 0 To value.Count - 1
                Me._PriceParts.Add(DirectCast(value(idx), TBPSBOPricePart))
            Next
        End Set
    End Property

    ReadOnly Property PricePartsCount As Integer Implements IBPSBOUnitPrice.PricePartsCount
        Get
            Return Me._PriceParts.Count
        End Get
    End Property

End Class

''' <summary>
''' A price for a region: region name and kind, a time value and one unit price.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ComDefaultInterface(GetType(IBPSBOPrice))> _
<Guid("23BE5950-4FDB-3C17-81E9-E1D87FDE0551")> _
Public Class TBPSBOPrice
    Implements IBPSBOPrice

    ''' <summary>
    ''' Created up front so UnitPrice is not Nothing after the parameterless constructor; the
    ''' service constructor replaces it with a converted copy.
    ''' </summary>
    Private _UnitPrice As New TBPSBOUnitPrice
    Private _Region As String
    Private _RegionKind As String
    Private _TimeValue As Double

    Friend Sub New()
        MyBase.New()
    End Sub

    Friend Sub New(AData As SBOServiceDienst.SBOPrice)
        Me.New()
        Me._Region = AData.Region
        Me._RegionKind = AData.RegionKind
        Me._TimeValue = AData.TimeValue
        Me._UnitPrice = New TBPSBOUnitPrice(AData.UnitPrice)
    End Sub

    Property Region As String Implements IBPSBOPrice.Region
        Get
            Return Me._Region
        End Get
        Set(value As String)
            Me._Region = value
        End Set
    End Property

    Property RegionKind As String Implements IBPSBOPrice.RegionKind
        Get
            Return Me._RegionKind
        End Get
        Set(value As String)
            Me._RegionKind = value
        End Set
    End Property

    Property TimeValue As Double Implements IBPSBOPrice.TimeValue
        Get
            Return Me._TimeValue
        End Get
        Set(value As Double)
            Me._TimeValue = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only: callers change the returned unit price in place instead of assigning a new one.
    ''' </summary>
    ReadOnly Property UnitPrice As IBPSBOUnitPrice Implements IBPSBOPrice.UnitPrice
        Get
            Return Me._UnitPrice
        End Get
    End Property

End Class
