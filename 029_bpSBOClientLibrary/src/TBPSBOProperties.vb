' Provides COM-visible wrappers for the property and taxonomy data of the SBOServiceDienst
' service. The complement, domain and numeric property classes derive from TBPSBOProperty, fill
' their Id and Idx from service objects in Friend constructors and turn back into service objects
' through ToSBOProperty. TBPSBOTaxonomyTypeHelper keeps a taxonomy type either as a name or as a
' TBPSBOTaxonomyType value and derives the other form when read. TBPSBOTaxonomy uses it to turn
' the type string from the service into the enum, and TBPSBOTextPart points into the inherited
' Properties collection by PropertyId and PropertyIndex.
Imports System.Runtime.InteropServices

''' <summary>
''' Holds one of two forms at a time: setting Name resets the enum to none, setting Enum clears the
''' name, and each getter falls back to converting the other form.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ComDefaultInterface(GetType(IBPSBOTaxonomyTypeHelper))> _
<Guid("40CDDCED-5456-3496-BD15-52E1B93F5A3F")> _
Public Class TBPSBOTaxonomyTypeHelper
    Implements IBPSBOTaxonomyTypeHelper

    Private _Name As String = String.Empty
    Private _Enum As TBPSBOTaxonomyType = TBPSBOTaxonomyType.none

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' With no stored name the text comes from the enum, e.g. after Enum is set to a member X, Name
    ''' reads "X"; with both forms empty it reads String.Empty.
    ''' </summary>
    Public Property Name As String Implements IBPSBOTaxonomyTypeHelper.Name
        Get
            If String.IsNullOrEmpty(_Name) Then
                Return Me.EnumToName()
            Else
                Return _Name
            End If
        End Get
        Set(ByVal Value As String)
            _Name = Value
            _Enum = TBPSBOTaxonomyType.none
        End Set
    End Property

    ''' <summary>
    ''' With the stored enum at none, the value is parsed from the name, so a name matching no
    ''' member reads as none.
    ''' </summary>
    Public Property [Enum] As TBPSBOTaxonomyType Implements IBPSBOTaxonomyTypeHelper.Enum
        Get
            If _Enum = TBPSBOTaxonomyType.none Then
                Return Me.NameToEnum()
            Else
                Return _Enum
            End If
        End Get
        Set(ByVal Value As TBPSBOTaxonomyType)
            _Enum = Value
            _Name = String.Empty
        End Set
    End Property

    ''' <summary>
    ''' Returns Name, so a helper set only through Enum prints the member's name.
    ''' </summary>
    Public Overrides Function ToString() As String Implements IBPSBOTaxonomyTypeHelper.ToString
        Return Me.Name
    End Function

    Private Function EnumToName() As String
        If _Enum = TBPSBOTaxonomyType.none Then
            Return String.Empty
        Else
            Return _Enum.ToString
        End If
    End Function

    ''' <summary>
    ''' Compares the name of every enum member with the stored name and returns a member only when
    ''' exactly one matches; an empty name or zero or several matches give none.
    ''' </summary>
    Private Function NameToEnum() As TBPSBOTaxonomyType
        Dim retVal As TBPSBOTaxonomyType = TBPSBOTaxonomyType.none
        If Not String.IsNullOrEmpty(_Name) Then
            ' Enum.GetValues yields the members as boxed values; each is read as Integer and cast
            ' back to the enum so its member name can be compared.
            Dim tmp = From TaxonomyType As Integer In System.Enum.GetValues(GetType(TBPSBOTaxonomyType)) _
                      Where CType(TaxonomyType, TBPSBOTaxonomyType).ToString() = _Name
            If tmp.Count = 1 Then
                retVal = CType(tmp(0), TBPSBOTaxonomyType)
            End If
        End If
        Return retVal
    End Function

End Class

''' <summary>
''' Refers to a property by id and index instead of holding it; GetPropertyItem resolves the
''' reference against the inherited Properties collection.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ComDefaultInterface(GetType(IBPSBOTextPart))> _
<Guid("C621A838-7CE7-3165-9603-12307391F86C")> _
Public Class TBPSBOTextPart
    Inherits TBPSBOTextPartBase
    Implements IBPSBOTextPart

    Property PropertyId As Integer Implements IBPSBOTextPart.PropertyId
    Property PropertyIndex As Integer Implements IBPSBOTextPart.PropertyIndex

    Friend Sub New()
        MyBase.New()
    End Sub

    Friend Sub New(ByVal AData As SBOServiceDienst.SBOTextPart)
        Me.New()
        Me.PropertyId = AData.PropertyId
        Me.PropertyIndex = AData.PropertyIndex
    End Sub

    ''' <summary>
    ''' A property must match both PropertyId and PropertyIndex. Zero or several matches return
    ''' Nothing, so callers must treat Nothing as "not found or ambiguous".
    ''' </summary>
    Public Overrides Function GetPropertyItem() As IBPSBOProperty Implements IBPSBOTextPart.GetPropertyItem
        Dim tmp = From AProperty As TBPSBOProperty In Properties _
                  Where AProperty.Id = PropertyId And AProperty.Idx = PropertyIndex

        Return If(tmp.Count = 1, tmp(0), Nothing)
    End Function

End Class

''' <summary>
''' Complement property with a type and an ordered list of editable text items.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ComDefaultInterface(GetType(IBPSBOComplementProperty))> _
<Guid("B0224590-98D4-3393-A1C3-F755CC192FBB")> _
Public Class TBPSBOComplementProperty
    Inherits TBPSBOProperty
    Implements IBPSBOComplementProperty

    Private _EditableTexts As New List(Of TBPSBOTextPartItem)
    Private _Type As TBPSBOComplementPropertyType

    Public Sub New()
        MyBase.New()
    End Sub

    Friend Sub New(ByVal AData As SBOServiceDienst.SBOComplementProperty)
        Me.New
        Me.Id = AData.Id
        Me.Idx = AData.Idx
        ' CType keeps the underlying number, so the service enum and TBPSBOComplementPropertyType
        ' must use the same numeric values.
        Me.Type = CType(AData.Type, TBPSBOComplementPropertyType)
        ' Each service text item goes through TBPSBOTextPartItem.ToBPSBOTextPartItem and is
        ' appended in the service order.
        For Each TextItem As SBOServiceDienst.SBOTextPartItem In AData.EditableText
            Me.AddEditableTextItem(TBPSBOTextPartItem.ToBPSBOTextPartItem(TextItem))
        Next
    End Sub

    ''' <summary>
    ''' Overloads hides the base Id and Idx by name; reads and writes still go through MyBase, so
    ''' TBPSBOProperty stores the same values.
    ''' </summary>
    Public Overloads Property Id As Integer
        Get
            Return MyBase.Id
        End Get
        Set(value As Integer)
            MyBase.Id = value
        End Set
    End Property

    Public Overloads Property Idx As Integer
        Get
            Return MyBase.Idx
        End Get
        Set(value As Integer)
            MyBase.Idx = value
        End Set
    End Property

    Public Property Type As TBPSBOComplementPropertyType Implements IBPSBOComplementProperty.Type
        Get
            Return _Type
        End Get
        Set(ByVal value As TBPSBOComplementPropertyType)
            _Type = value
        End Set
    End Property

    ''' <summary>
    ''' Only TBPSBOTextPartItem instances pass the DirectCast. The result is the new count, which is
    ''' the one-based position of the added item.
    ''' </summary>
    Public Function AddEditableTextItem(ByVal AItem As IBPSBOTextPartItem) As Integer Implements IBPSBOComplementProperty.AddEditableTextItem
        Me._EditableTexts.Add(DirectCast(AItem, TBPSBOTextPartItem))
        Return Me._EditableTexts.Count
    End Function

    Public Sub ClearEditableTexts() Implements IBPSBOComplementProperty.ClearEditableTexts
        Me._EditableTexts.Clear()
    End Sub

    ReadOnly Property EditableTextsCount As Integer Implements IBPSBOComplementProperty.EditableTextsCount
        Get
            Return Me._EditableTexts.Count()
        End Get
    End Property

    ''' <summary>
    ''' Zero-based; an index outside the list throws ArgumentOutOfRangeException.
    ''' </summary>
    ReadOnly Property EditableTextItem(ByVal Index As Integer) As IBPSBOTextPartItem
        Get
            Return Me._EditableTexts(Index)
        End Get
    End Property

    ''' <summary>
    ''' The getter returns a copied array. The setter empties the list and adds each element, and
    ''' stops with InvalidCastException at the first element that is not a TBPSBOTextPartItem.
    ''' </summary>
    Property EditableTexts() As IBPSBOTextPartItem() Implements IBPSBOComplementProperty.EditableTexts
        Get
            Return Me._EditableTexts.ToArray
        End Get
        Set(ByVal value As IBPSBOTextPartItem())
            Me._EditableTexts.Clear()
            For idx As Integer = 0 To value.Count - 1
                Me._EditableTexts.Add(DirectCast(value(idx), TBPSBOTextPartItem))
            Next
        End Set
    End Property

    Friend Overrides Function ToSBOProperty() As SBOServiceDienst.SBOProperty
        Dim retVal As New SBOServiceDienst.SBOComplementProperty()
        retVal.Id = Me.Id
        retVal.Idx = Me.Idx
        retVal.Type = CType(Me._Type, SBOServiceDienst.SBOComplementPropertyType)
        ' Sizes the array to the list: with three items ReDim gives indexes 0 to 2, and with none
        ' the upper bound of -1 gives an empty array.
        ReDim retVal.EditableText(Me._EditableTexts.Count - 1)
        ' Starts at -1 because it is raised before each store, so the first item goes to index 0.
        Dim idx As Integer = -1
        For Each x As TBPSBOTextPartItem In Me._EditableTexts
            idx += 1
            retVal.EditableText(idx) = x.ToSBOTextPartItem
        Next
        Return retVal
    End Function

    ''' <summary>
    ''' Item texts are joined with no separator and come after the base text and the type name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim Str As String = String.Empty
        For Each x As TBPSBOTextPartItem In Me.EditableTexts
            Str += x.ToString()
        Next
        Return MyBase.ToString() + String.Format("; Type: {0}; Text: {1}", Me.Type.ToString(), Str)
    End Function

End Class

''' <summary>
''' Domain property: the base id and index plus a ValueId.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ComDefaultInterface(GetType(IBPSBODomainProperty))> _
<Guid("28239448-AFD1-34CD-A5F1-C5ED4534736E")> _
Public Class TBPSBODomainProperty
    Inherits TBPSBOProperty
    Implements IBPSBODomainProperty

    Private _ValueID As Integer

    Public Sub New()
        MyBase.New()
    End Sub

    Friend Sub New(ByVal AData As SBOServiceDienst.SBODomainProperty)
        Me.New()
        Me.Id = AData.Id
        Me.Idx = AData.Idx
        Me.ValueId = AData.ValueId
    End Sub

    Public Overloads Property Id As Integer
        Get
            Return MyBase.Id
        End Get
        Set(value As Integer)
            MyBase.Id = value
        End Set
    End Property

    Public Overloads Property Idx As Integer
        Get
            Return MyBase.Idx
        End Get
        Set(value As Integer)
            MyBase.Idx = value
        End Set
    End Property

    Public Property ValueId As Integer Implements IBPSBODomainProperty.ValueId
        Get
            Return Me._ValueID
        End Get
        Set(value As Integer)
            Me._ValueID = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new service object on each call, copying Id, Idx and ValueId.
    ''' </summary>
    Friend Overrides Function ToSBOProperty() As SBOServiceDienst.SBOProperty
        Return New SBOServiceDienst.SBODomainProperty() With {
            .Id = Me.Id,
            .Idx = Me.Idx,
            .ValueId = Me.ValueId
        }
    End Function

    Public Overrides Function ToString() As String
        Return MyBase.ToString() + String.Format("; ValueID: {0}", Me.ValueId)
    End Function

End Class

''' <summary>
''' Numeric property: the base id and index plus a Double value.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ComDefaultInterface(GetType(IBPSBONumericProperty))> _
<Guid("3B7C301B-5E70-3EB0-9CB2-19FF830083B0")> _
Public Class TBPSBONumericProperty
    Inherits TBPSBOProperty
    Implements IBPSBONumericProperty

    Private _NumericValue As Double

    Public Sub New()
        MyBase.New()
    End Sub

    Friend Sub New(ByVal AData As SBOServiceDienst.SBONumericProperty)
        Me.New()
        Me.Id = AData.Id
        Me.Idx = AData.Idx
        Me._NumericValue = AData.NumericValue
    End Sub

    Public Overloads Property Id As Integer
        Get
            Return MyBase.Id
        End Get
        Set(value As Integer)
            MyBase.Id = value
        End Set
    End Property

    Public Overloads Property Idx As Integer
        Get
            Return MyBase.Idx
        End Get
        Set(value As Integer)
            MyBase.Idx = value
        End Set
    End Property

    Public Property NumericValue As Double Implements IBPSBONumericProperty.NumericValue
        Get
            Return Me._NumericValue
        End Get
        Set(value As Double)
            Me._NumericValue = value
        End Set
    End Property

    Friend Overrides Function ToSBOProperty() As SBOServiceDienst.SBOProperty
        Return New SBOServiceDienst.SBONumericProperty() With {
            .Id = Me.Id,
            .Idx = Me.Idx,
            .NumericValue = Me._NumericValue
        }
    End Function

    Public Overrides Function ToString() As String
        ' NumericValue.ToString uses the current culture, so the decimal separator in this text
        ' depends on it.
        Return MyBase.ToString() + String.Format("; NumericValue: {0}", Me.NumericValue.ToString())
    End Function

End Class

''' <summary>
''' Taxonomy entry with a type and a string value; the type is kept as text in a helper and turned
''' into the enum only when Type is read.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ComDefaultInterface(GetType(IBPSBOTaxonomy))> _
<Guid("42F9F22E-917C-3E57-A321-5A3B99194F5A")> _
Public Class TBPSBOTaxonomy
    Implements IBPSBOTaxonomy

    Private _TaxonomyType As IBPSBOTaxonomyTypeHelper
    Private _Value As String

    Private Sub New()
        MyBase.New()
    End Sub

    Friend Sub New(ByVal AData As SBOServiceDienst.SBOTaxonomy)
        Me.New()
        ' Stores the service type string as the helper's name, which resets its enum; Type later
        ' parses the name, so a string that names no member reads as none.
        Me.TaxonomyType.Name = AData.Type
        Me._Value = AData.Value
    End Sub

    ''' <summary>
    ''' Creates the helper on first use, so the constructor and every reader get an object even
    ''' though the field starts as Nothing.
    ''' </summary>
    Private ReadOnly Property TaxonomyType As IBPSBOTaxonomyTypeHelper
        Get
            If IsNothing(_TaxonomyType) Then
                _TaxonomyType = New TBPSBOTaxonomyTypeHelper
            End If
            Return _TaxonomyType
        End Get
    End Property

    ''' <summary>
    ''' Read-only: the type is set only in the service constructor.
    ''' </summary>
    ReadOnly Property Type As TBPSBOTaxonomyType Implements IBPSBOTaxonomy.Type
        Get
            Return Me.TaxonomyType.Enum
        End Get
    End Property

    Public Property Value As String Implements IBPSBOTaxonomy.Value
        Get
            Return Me._Value
        End Get
        Set(value As String)
            Me._Value = value
        End Set
    End Property

    ''' <summary>
    ''' Prints the type name, a space and the value; a type string that matches no member still
    ''' prints, because Name returns the stored text unchanged.
    ''' </summary>
    Public Overrides Function ToString() As String Implements IBPSBOTaxonomy.ToString
        Return Me.TaxonomyType.Name + " " + Me._Value
    End Function
End Class
