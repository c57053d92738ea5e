' Wraps data objects from the BIMServiceDienst service namespace in COM-visible classes, each
' exposing only its named interface to COM clients. Data enters through constructors that take a
' service object and copy its fields. Where a service type has several concrete variants, an
' abstract base's shared Create factory picks the wrapper class from the runtime type. Child
' collections are kept in lists that are created on first read and exposed as array copies, with
' Count and indexed-item properties for COM clients. TBPBIMElementWorkItemPricing is the widest
' type: it assembles taxonomies, an STLB group and price parts, and derives its Price from the
' parts.
Imports System.Runtime.InteropServices
Imports bp_DBDBimClientLibraryV2.BIMServiceDienst

<ComDefaultInterface(GetType(IBPDINSPECFeatureValueIdentification)), ClassInterface(ClassInterfaceType.None)>
Public MustInherit Class TBPDINSPECFeatureValueIdentification
  Implements IBPDINSPECFeatureValueIdentification

  ''' <summary>
  ''' Chooses the wrapper by the runtime type of AData; any other type, and Nothing, yields Nothing.
  ''' </summary>
  Public Shared Function Create(AData As Object) As IBPDINSPECFeatureValueIdentification
    If TypeOf (AData) Is DINSPECDomainFeatureValueIdentification Then
      Return New TBPDINSPECDomainFeatureValueIdentification(CType(AData, DINSPECDomainFeatureValueIdentification))
    ElseIf TypeOf (AData) Is DINSPECNumericFeatureValueIdentification Then
      Return New TBPDINSPECNumericFeatureValueIdentification(CType(AData, DINSPECNumericFeatureValueIdentification))
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' Protected, so only the concrete variants can be instantiated.
  ''' </summary>
  Protected Sub New()
    MyBase.New
  End Sub

  ''' <summary>
  ''' Single storage for the feature id; the subclasses shadow it to satisfy their own interface
  ''' member but read and write this same value.
  ''' </summary>
  Public Property FeatureId() As Global.System.Guid Implements IBPDINSPECFeatureValueIdentification.FeatureId

End Class

''' <summary>
''' Abstract base for one component of a price; it stores the amount, and the caption comes from the
''' overridable GetName.
''' </summary>
<ComDefaultInterface(GetType(IBPBIMPricePart)), ClassInterface(ClassInterfaceType.None)>
Public MustInherit Class TBPBIMPricePart
  Implements IBPBIMPricePart
  ''' <summary>
  ''' Same factory pattern as above, mapping the four service price-part types to their wrappers; an
  ''' unrecognised type or Nothing yields Nothing.
  ''' </summary>
  Public Shared Function Create(AData As Object) As IBPBIMPricePart
    If TypeOf (AData) Is BIMPricePartEquipment Then
      Return New TBPBIMPricePartEquipment(CType(AData, BIMPricePartEquipment))
    ElseIf TypeOf (AData) Is BIMPricePartMaterial Then
      Return New TBPBIMPricePartMaterial(CType(AData, BIMPricePartMaterial))
    ElseIf TypeOf (AData) Is BIMPricePartWage Then
      Return New TBPBIMPricePartWage(CType(AData, BIMPricePartWage))
    ElseIf TypeOf (AData) Is BIMPricePartOther Then
      Return New TBPBIMPricePartOther(CType(AData, BIMPricePartOther))
    End If
    Return Nothing
  End Function

  Protected Sub New()
    MyBase.New()
  End Sub
  Public Property Value As Decimal Implements IBPBIMPricePart.Value


  ''' <summary>
  ''' Goes through the overridable GetName, so even a reference typed as IBPBIMPricePart gets the
  ''' subclass caption; for example, a TBPBIMPricePartWage read this way returns "Lohn".
  ''' </summary>
  Public ReadOnly Property Name As String Implements IBPBIMPricePart.Name
    Get
      Return GetName()
    End Get
  End Property

  ''' <summary>
  ''' Default caption for a part without an override.
  ''' </summary>
  Protected Overridable Function GetName() As String
    Return String.Empty
  End Function
End Class

''' <summary>
''' Equipment price part; Value and Name are shadowed only so the class can implement the
''' IBPBIMPricePartEquipment members, while the storage stays in the base.
''' </summary>
<ComDefaultInterface(GetType(IBPBIMPricePartEquipment)), ClassInterface(ClassInterfaceType.None)>
Public Class TBPBIMPricePartEquipment
  Inherits TBPBIMPricePart
  Implements IBPBIMPricePartEquipment

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(ByVal AData As BIMPricePartEquipment)
    MyBase.New()
    ' Value resolves to the shadowing property, which writes the base value; AData is dereferenced
    ' without a check, so it must not be Nothing.
    Value = AData.Value
  End Sub

  ''' <summary>
  ''' No field of its own: setting the value through either interface changes the same base value.
  ''' </summary>
  Public Shadows Property Value As Decimal Implements IBPBIMPricePartEquipment.Value
    Get
      Return MyBase.Value
    End Get
    Set(ByVal AValue As Decimal)
      MyBase.Value = AValue
    End Set
  End Property

  Public Shadows ReadOnly Property Name As String Implements IBPBIMPricePartEquipment.Name
    Get
      Return GetName()
    End Get
  End Property

  ''' <summary>
  ''' Caption reported for equipment parts, matching the German label of TBPBIMPriceTyp.Equipment.
  ''' </summary>
  Protected Overrides Function GetName() As String
    Return "Geräte"
  End Function
End Class

''' <summary>
''' Material price part, built the same way as the equipment part.
''' </summary>
<ComDefaultInterface(GetType(IBPBIMPricePartMaterial)), ClassInterface(ClassInterfaceType.None)>
Public Class TBPBIMPricePartMaterial
  Inherits TBPBIMPricePart
  Implements IBPBIMPricePartMaterial

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(ByVal AData As BIMPricePartMaterial)
    MyBase.New()
    ' AData must not be Nothing; the value lands in the base storage.
    Value = AData.Value
  End Sub

  Public Shadows Property Value As Decimal Implements IBPBIMPricePartMaterial.Value
    Get
      Return MyBase.Value
    End Get
    Set(ByVal AValue As Decimal)
      MyBase.Value = AValue
    End Set
  End Property

  Public Shadows ReadOnly Property Name As String Implements IBPBIMPricePartMaterial.Name
    Get
      Return GetName()
    End Get
  End Property

  Protected Overrides Function GetName() As String
    Return "Material"
  End Function
End Class

''' <summary>
''' Price part for other costs, built the same way as the equipment part.
''' </summary>
<ComDefaultInterface(GetType(IBPBIMPricePartOther)), ClassInterface(ClassInterfaceType.None)>
Public Class TBPBIMPricePartOther
  Inherits TBPBIMPricePart
  Implements IBPBIMPricePartOther

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(ByVal AData As BIMPricePartOther)
    MyBase.New()
    Value = AData.Value
  End Sub

  Public Shadows Property Value As Decimal Implements IBPBIMPricePartOther.Value
    Get
      Return MyBase.Value
    End Get
    Set(ByVal AValue As Decimal)
      MyBase.Value = AValue
    End Set
  End Property

  Public Shadows ReadOnly Property Name As String Implements IBPBIMPricePartOther.Name
    Get
      Return GetName()
    End Get
  End Property

  Protected Overrides Function GetName() As String
    Return "Sonstiges"
  End Function
End Class

''' <summary>
''' Wage price part, built the same way as the equipment part.
''' </summary>
<ComDefaultInterface(GetType(IBPBIMPricePartWage)), ClassInterface(ClassInterfaceType.None)>
Public Class TBPBIMPricePartWage
  Inherits TBPBIMPricePart
  Implements IBPBIMPricePartWage

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(ByVal AData As BIMPricePartWage)
    MyBase.New()
    Value = AData.Value
  End Sub

  Public Shadows Property Value As Decimal Implements IBPBIMPricePartWage.Value
    Get
      Return MyBase.Value
    End Get
    Set(ByVal AValue As Decimal)
      MyBase.Value = AValue
    End Set
  End Property

  Public Shadows ReadOnly Property Name As String Implements IBPBIMPricePartWage.Name
    Get
      Return GetName()
    End Get
  End Property

  Protected Overrides Function GetName() As String
    Return "Lohn"
  End Function
End Class

''' <summary>
''' STLB group: catalog name, group id and a list of properties, each built through
''' TBPSTLBProperty.Create.
''' </summary>
<ComDefaultInterface(GetType(IBPSTLBGroup)), ClassInterface(ClassInterfaceType.None)>
Public Class TBPSTLBGroup
  Implements IBPSTLBGroup

  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' A Nothing AData leaves CatalogName Nothing, GroupID 0 and the property list empty.
  ''' </summary>
  Public Sub New(AData As STLBGroup)
    MyBase.New()
    If Not IsNothing(AData) Then
      CatalogName = AData.CatalogName
      GroupID = AData.GroupId
      ' Reading Properties runs its getter, which creates _Properties when it is missing, so the
      ' test always passes; its effect is that _Properties exists before Add is called.
      If Not IsNothing(Properties) Then
        For Each Item In AData.Properties
          _Properties.Add(TBPSTLBProperty.Create(Item))
        Next
      End If
    End If
  End Sub

  Property CatalogName As String Implements IBPSTLBGroup.CatalogName
  Property GroupID As Integer Implements IBPSTLBGroup.GroupID
  Private _Properties As List(Of IBPSTLBProperty)
  ''' <summary>
  ''' Each read returns a new array copy, so changing the returned array does not change the group.
  ''' </summary>
  ReadOnly Property Properties As IBPSTLBProperty() Implements IBPSTLBGroup.Properties
    Get
      If IsNothing(_Properties) Then
        _Properties = New List(Of IBPSTLBProperty)
      End If
      Return _Properties.ToArray
    End Get
  End Property

  ''' <summary>
  ''' Counts by copying the list to an array; an empty group gives 0.
  ''' </summary>
  ReadOnly Property PropertiesCount As Integer Implements IBPSTLBGroup.PropertiesCount
    Get
      Return Properties.Count
    End Get
  End Property

  ''' <summary>
  ''' Zero-based access for callers that cannot index arrays; an Index outside 0 to
  ''' PropertiesCount-1 throws from the array indexer.
  ''' </summary>
  ReadOnly Property PropertyItem(Index As Integer) As IBPSTLBProperty
    Get
      Return Properties(Index)
    End Get
  End Property

End Class

''' <summary>
''' Adds no members beyond TBPSTLBTextPartItem; only its type and its default COM interface set it
''' apart.
''' </summary>
<ComDefaultInterface(GetType(IBPSTLBBreak)), ClassInterface(ClassInterfaceType.None)>
Public Class TBPSTLBBreak
  Inherits TBPSTLBTextPartItem
  Implements IBPSTLBBreak

  Public Sub New()
    MyBase.New()
  End Sub

End Class

''' <summary>
''' Complement property: Id and Idx are shadowed onto the base storage, and the class adds a type
''' and a list of editable text parts.
''' </summary>
<ComDefaultInterface(GetType(IBPSTLBComplementProperty)), ClassInterface(ClassInterfaceType.None)>
Public Class TBPSTLBComplementProperty
  Inherits TBPSTLBProperty
  Implements IBPSTLBComplementProperty

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(ByVal AData As STLBComplementProperty)
    MyBase.New()
    Id = AData.Id
    Idx = AData.Idx
    ' CType between two enums converts by underlying number, so TBPSTLBComplementPropertyType must
    ' keep the same numeric values as the service enum.
    Type = CType(AData.Type, TBPSTLBComplementPropertyType)
    ' The getter call creates _EditableText, so the loop below can add to it; each item goes
    ' through TBPSTLBTextPartItem.Create.
    If Not IsNothing(EditableText) Then
      For Each Item In AData.EditableText
        _EditableText.Add(TBPSTLBTextPartItem.Create(Item))
      Next
    End If
  End Sub

  Public Shadows Property Id As Integer Implements IBPSTLBComplementProperty.Id
    Get
      Return MyBase.Id
    End Get
    Set(ByVal value As Integer)
      MyBase.Id = value
    End Set
  End Property

  Public Shadows Property Idx As Integer Implements IBPSTLBComplementProperty.Idx
    Get
      Return MyBase.Idx
    End Get
    Set(ByVal value As Integer)
      MyBase.Idx = value
    End Set
  End Property

  Public Property Type As TBPSTLBComplementPropertyType Implements IBPSTLBComplementProperty.Type

  Private _EditableText As List(Of IBPSTLBTextPartItem)
  ''' <summary>
  ''' Returns a new array copy on every read, like the other collection properties.
  ''' </summary>
  ReadOnly Property EditableText As IBPSTLBTextPartItem() Implements IBPSTLBComplementProperty.EditableText
    Get
      If IsNothing(_EditableText) Then
        _EditableText = New List(Of IBPSTLBTextPartItem)()
      End If
      Return _EditableText.ToArray
    End Get
  End Property

  ReadOnly Property EditableTextItemCount As Integer Implements IBPSTLBComplementProperty.EditableTextItemCount
    Get
      Return EditableText.Count
    End Get
  End Property

  ''' <summary>
  ''' Zero-based; an out-of-range Index throws from the array indexer.
  ''' </summary>
  ReadOnly Property EditableTextItem(ByVal Index As Integer) As IBPSTLBTextPartItem
    Get
      Return EditableText(Index)
    End Get
  End Property

End Class

''' <summary>
''' Domain property: Id and Idx are kept in the base, and the selected domain value id is kept here.
''' </summary>
<ComDefaultInterface(GetType(IBPSTLBDomainProperty)), ClassInterface(ClassInterfaceType.None)>
Public Class TBPSTLBDomainProperty
  Inherits TBPSTLBProperty
  Implements IBPSTLBDomainProperty

  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Copies the three ids straight from AData, which must not be Nothing.
  ''' </summary>
  Public Sub New(ByVal AData As STLBDomainProperty)
    MyBase.New()
    Id = AData.Id
    Idx = AData.Idx
    ValueId = AData.ValueId
  End Sub

  Public Shadows Property Id As Integer Implements IBPSTLBDomainProperty.Id
    Get
      Return MyBase.Id
    End Get
    Set(ByVal value As Integer)
      MyBase.Id = value
    End Set
  End Property

  Public Shadows Property Idx As Integer Implements IBPSTLBDomainProperty.Idx
    Get
      Return MyBase.Idx
    End Get
    Set(ByVal value As Integer)
      MyBase.Idx = value
    End Set
  End Property

  Public Property ValueId As Integer Implements IBPSTLBDomainProperty.ValueId

End Class

''' <summary>
''' Node of a DIN SPEC feature tree: an element id, child feature sets and feature values.
''' </summary>
<ComDefaultInterface(GetType(IBPDINSPECFeatureSet)), ClassInterface(ClassInterfaceType.None)>
Public Class TBPDINSPECFeatureSet
  Implements IBPDINSPECFeatureSet


  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(AData As DINSPECFeatureSet)
    MyBase.New()
    If Not IsNothing(AData) Then
      ElementId = AData.ElementId
      ' The getter call creates _FeatureSets before the loop adds to it; the same holds for
      ' _FeatureValues below.
      If Not IsNothing(FeatureSets) Then
        For Each Item In AData.FeatureSets
          ' Recursion: each child constructor copies its own children, so the whole tree is copied
          ' depth-first as deep as the data goes.
          _FeatureSets.Add(New TBPDINSPECFeatureSet(Item))
        Next
      End If
      If Not IsNothing(FeatureValues) Then
        For Each Item In AData.FeatureValues
          ' Each value goes through the factory, which picks the domain or numeric wrapper.
          _FeatureValues.Add(TBPDINSPECFeatureValueIdentification.Create(Item))
        Next
      End If
    End If
  End Sub

  Public Property ElementId As Guid Implements IBPDINSPECFeatureSet.ElementId

  Private _FeatureSets As List(Of IBPDINSPECFeatureSet)
  ReadOnly Property FeatureSets As IBPDINSPECFeatureSet() Implements IBPDINSPECFeatureSet.FeatureSets
    Get
      If IsNothing(_FeatureSets) Then
        _FeatureSets = New List(Of IBPDINSPECFeatureSet)()
      End If
      Return _FeatureSets.ToArray
    End Get
  End Property

  Private _FeatureValues As List(Of IBPDINSPECFeatureValueIdentification)
  ReadOnly Property FeatureValues As IBPDINSPECFeatureValueIdentification() Implements IBPDINSPECFeatureSet.FeatureValues
    Get
      If IsNothing(_FeatureValues) Then
        _FeatureValues = New List(Of IBPDINSPECFeatureValueIdentification)()
      End If
      Return _FeatureValues.ToArray
    End Get
  End Property

End Class

''' <summary>
''' Domain feature value: the feature id is kept in the base, and the chosen value is identified by
''' ValueId.
''' </summary>
<ComDefaultInterface(GetType(IBPDINSPECDomainFeatureValueIdentification)), ClassInterface(ClassInterfaceType.None)>
Public Class TBPDINSPECDomainFeatureValueIdentification
  Inherits TBPDINSPECFeatureValueIdentification
  Implements IBPDINSPECDomainFeatureValueIdentification

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(AData As DINSPECDomainFeatureValueIdentification)
    MyBase.New()
    FeatureId = AData.FeatureId
    ValueId = AData.ValueId
  End Sub

  Public Shadows Property FeatureId As Guid Implements IBPDINSPECDomainFeatureValueIdentification.FeatureId
    Get
      Return MyBase.FeatureId
    End Get
    Set(ByVal value As Guid)
      MyBase.FeatureId = value
    End Set
  End Property

  Public Property ValueId As Guid Implements IBPDINSPECDomainFeatureValueIdentification.ValueId

End Class

''' <summary>
''' Numeric feature value: the feature id is kept in the base, together with a decimal value.
''' </summary>
<ComDefaultInterface(GetType(IBPDINSPECNumericFeatureValueIdentification)), ClassInterface(ClassInterfaceType.None)>
Public Class TBPDINSPECNumericFeatureValueIdentification
  Inherits TBPDINSPECFeatureValueIdentification
  Implements IBPDINSPECNumericFeatureValueIdentification

  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(AData As DINSPECNumericFeatureValueIdentification)
    MyBase.New()
    FeatureId = AData.FeatureId
    Value = AData.Value
  End Sub

  Public Shadows Property FeatureId As Guid Implements IBPDINSPECNumericFeatureValueIdentification.FeatureId
    Get
      Return MyBase.FeatureId
    End Get
    Set(ByVal value As Guid)
      MyBase.FeatureId = value
    End Set
  End Property

  Public Property Value As Decimal Implements IBPDINSPECNumericFeatureValueIdentification.Value

End Class

''' <summary>
''' Enthält eine Taxon-Zuordnung für Revit-Elemente
''' </summary>
<ComDefaultInterface(GetType(IBPBIMTaxonomy)), ClassInterface(ClassInterfaceType.None)>
Public Class TBPBIMTaxonomy
  Implements IBPBIMTaxonomy

  ''' <summary>
  ''' Typ der Taxonomie
  ''' </summary>
  Private _Type As IBPBIMTaxonomyType
  ''' <summary>
  ''' Creates the type object on first read, so Type is never Nothing; the data constructor relies
  ''' on this when it assigns Type.Name.
  ''' </summary>
  ReadOnly Property Type As IBPBIMTaxonomyType Implements IBPBIMTaxonomy.Type
    Get
      If IsNothing(_Type) Then
        _Type = New TBPBIMTaxonomyType()
      End If
      Return _Type
    End Get
  End Property

  ''' <summary>
  ''' Identifizierender Wert
  ''' </summary>
  Property Value As String Implements IBPBIMTaxonomy.Value

  ''' <summary>
  ''' Konstruktor
  ''' </summary>
  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Konstruktor aus Datenobjekt
  ''' </summary>
  ''' <param name="AData">Das Datenobjekt</param>
  Public Sub New(ByVal AData As BIMTaxonomy)
    ' The base constructor runs implicitly; reading Type creates the type object, and setting Name
    ' clears any enum stored there.
    Type.Name = AData.Type
    ' _Value is the backing field of the auto-property Value.
    _Value = AData.Value
  End Sub

  ''' <summary>
  ''' Erzeugt eine Zeichenkettendarstellung
  ''' </summary>
  Public Overrides Function ToString() As String
    ' For example, type name "ABC" and value "42" give "ABC 42".
    Return Type.Name & " " & _Value
  End Function
End Class

''' <summary>
''' Enthält eine Taxonomie
''' </summary>
<ComDefaultInterface(GetType(IBPBIMTaxonomyType)), ClassInterface(ClassInterfaceType.None)>
Public Class TBPBIMTaxonomyType
  Implements IBPBIMTaxonomyType

  ''' <summary>
  ''' Bezeichnung (Name) der Taxonomie
  ''' </summary>
  Private _Name As String = String.Empty
  ''' <summary>
  ''' Together with _Name, at most one of the two is set, because each setter clears the other; the
  ''' getters derive the missing one.
  ''' </summary>
  Private _Enum As TBPBIMTaxonomyTypeEnum = TBPBIMTaxonomyTypeEnum.None

  ''' <summary>
  ''' An empty stored name falls back to the text of the stored enum.
  ''' </summary>
  Property Name As String Implements IBPBIMTaxonomyType.Name
    Get
      If String.IsNullOrEmpty(_Name) Then
        Return EnumToName()
      Else
        Return _Name
      End If
    End Get
    Set(ByVal value As String)
      _Name = value
      ' Clearing the enum makes the Enum getter derive its result from this name.
      _Enum = TBPBIMTaxonomyTypeEnum.None
    End Set
  End Property

  Public Overrides Function ToString() As String
    Return Name
  End Function

  ''' <summary>
  ''' Underscores in the member name become hyphens, so a member spelled A_B reads as "A-B"; None
  ''' gives an empty string.
  ''' </summary>
  Private Function EnumToName() As String
    If _Enum = TBPBIMTaxonomyTypeEnum.None Then
      Return String.Empty
    Else
      Return Replace(_Enum.ToString, "_", "-")
    End If
  End Function

  ''' <summary>
  ''' Reverse of EnumToName: matches the stored name against each member's hyphenated name, ignoring
  ''' case; an empty name, or anything other than exactly one match, gives None.
  ''' </summary>
  Private Function NameToEnum() As TBPBIMTaxonomyTypeEnum
    NameToEnum = TBPBIMTaxonomyTypeEnum.None
    If Not String.IsNullOrEmpty(_Name) Then
      ' The enum values are read as Integers; each is cast back to the enum to get its member
      ' name, and both sides are upper-cased so that "a-b" and "A-B" compare equal.
      Dim Liste = CType([Enum].GetValues(GetType(TBPBIMTaxonomyTypeEnum)), Integer()).Where(Function(x) _Name.ToUpper.CompareTo(Replace(CType(x, TBPBIMTaxonomyTypeEnum).ToString, "_", "-").ToUpper) = 0)
      If Liste.Count = 1 Then
        NameToEnum = Liste.ElementAtOrDefault(0)
      End If
    End If
  End Function

  ''' <summary>
  ''' When no enum is stored, NameToEnum runs on every read without caching its result.
  ''' </summary>
  Property [Enum] As TBPBIMTaxonomyTypeEnum Implements IBPBIMTaxonomyType.Enum
    Get
      If _Enum = TBPBIMTaxonomyTypeEnum.None Then
        Return NameToEnum()
      Else
        Return _Enum
      End If
    End Get
    Set(ByVal value As TBPBIMTaxonomyTypeEnum)
      _Enum = value
      ' Clearing the name makes the Name getter derive its text from this enum.
      _Name = String.Empty
    End Set
  End Property

End Class

''' <summary>
''' Pricing of one work item on an element: captions, quantity, time value, taxonomies, an STLB
''' group and price parts, with Price derived from the parts.
''' </summary>
<ComDefaultInterface(GetType(IBPBIMElementWorkItemPricing)), ClassInterface(ClassInterfaceType.None)>
Public Class TBPBIMElementWorkItemPricing
  Implements IBPBIMElementWorkItemPricing

  Public Sub New()
    MyBase.New
  End Sub

  Public Sub New(ByVal AData As BIMElementWorkItemPricing)
    MyBase.New
    CaptionShort = AData.CaptionShort
    Quantity = AData.Quantity
    QuantityUnit = AData.QuantityUnit
    TimeValue = AData.TimeValue
    ' The getter call creates _Taxonomies before the loop adds to it; the same holds for
    ' _PriceParts below.
    If Not IsNothing(Taxonomies) Then
      For Each Item In AData.Taxonomies
        _Taxonomies.Add(New TBPBIMTaxonomy(Item))
      Next
    End If
    ' A Group is always built, so a Nothing AData.Group gives a group with default values.
    _Group = New TBPSTLBGroup(AData.Group)
    If Not IsNothing(PriceParts) Then
      For Each Item In AData.PriceParts
        _PriceParts.Add(TBPBIMPricePart.Create(Item))
      Next
    End If
  End Sub


  Public Property CaptionShort As String Implements IBPBIMElementWorkItemPricing.CaptionShort
  Public Property TimeValue As Decimal Implements IBPBIMElementWorkItemPricing.TimeValue
  Public Property Quantity As Decimal Implements IBPBIMElementWorkItemPricing.Quantity
  Public Property QuantityUnit As String Implements IBPBIMElementWorkItemPricing.QuantityUnit
  ''' <summary>
  ''' Recomputed from the price parts on every read, so it is not stored and cannot be set.
  ''' </summary>
  Public ReadOnly Property Price As Decimal Implements IBPBIMElementWorkItemPricing.Price
    Get
      Return GetPrice()
    End Get
  End Property

  Private _Group As IBPSTLBGroup
  ''' <summary>
  ''' Creates an empty group when none was assigned, so Group never returns Nothing.
  ''' </summary>
  Public ReadOnly Property Group As IBPSTLBGroup Implements IBPBIMElementWorkItemPricing.Group
    Get
      If IsNothing(_Group) Then
        _Group = New TBPSTLBGroup()
      End If
      Return _Group
    End Get
  End Property

  Private _Taxonomies As List(Of IBPBIMTaxonomy)
  Public ReadOnly Property Taxonomies As IBPBIMTaxonomy() Implements IBPBIMElementWorkItemPricing.Taxonomies
    Get
      If IsNothing(_Taxonomies) Then
        _Taxonomies = New List(Of IBPBIMTaxonomy)
      End If
      Return _Taxonomies.ToArray
    End Get
  End Property

  ReadOnly Property TaxonomiesCount As Integer Implements IBPBIMElementWorkItemPricing.TaxonomiesCount
    Get
      Return Taxonomies.Count
    End Get
  End Property

  ReadOnly Property TaxonomyItem(ByVal Index As Integer) As IBPBIMTaxonomy
    Get
      Return Taxonomies(Index)
    End Get
  End Property

  Private _PriceParts As List(Of IBPBIMPricePart)
  ''' <summary>
  ''' Bestandteile des Preises
  ''' </summary>
  ReadOnly Property PriceParts As IBPBIMPricePart() Implements IBPBIMElementWorkItemPricing.PriceParts
    Get
      If IsNothing(_PriceParts) Then
        _PriceParts = New List(Of IBPBIMPricePart)()
      End If
      Return _PriceParts.ToArray
    End Get
  End Property

  ''' <summary>
  ''' Anzahl der Bestandteile des Preises
  ''' </summary>
  ReadOnly Property PricePartsCount As Integer Implements IBPBIMElementWorkItemPricing.PricePartsCount
    Get
      Return PriceParts.Count
    End Get
  End Property

  ''' <summary>
  ''' Bestandteil des Preises
  ''' </summary>
  ReadOnly Property PricePartItem(ByVal Index As Integer) As IBPBIMPricePart Implements IBPBIMElementWorkItemPricing.PricePartItem
    Get
      Return PriceParts(Index)
    End Get
  End Property


  ''' <summary>
  ''' Sums the Value of every part, starting from 0; for example, wage 40.00 + material 12.50 +
  ''' equipment 7.50 gives 60.00, and an item with no parts gives 0.
  ''' </summary>
  Private Function GetPrice() As Decimal
    GetPrice = 0
    For Each Item In PriceParts
      GetPrice += Item.Value
    Next
  End Function
End Class

''' <summary>
''' Plain pair of captions, one for a feature and one for its value, copied from the service object.
''' </summary>
<ComDefaultInterface(GetType(IBPBIMFeatureValueDescription)), ClassInterface(ClassInterfaceType.None)>
Public Class TBPBIMFeatureValueDescription
  Implements IBPBIMFeatureValueDescription

  Public Sub New()
    MyBase.New
  End Sub

  Public Sub New(ByVal AData As BIMFeatureValueDescription)
    MyBase.New
    FeatureCaption = AData.FeatureCaption
    ValueCaption = AData.ValueCaption
  End Sub

  Property FeatureCaption As String Implements IBPBIMFeatureValueDescription.FeatureCaption
  Property ValueCaption As String Implements IBPBIMFeatureValueDescription.ValueCaption

End Class
