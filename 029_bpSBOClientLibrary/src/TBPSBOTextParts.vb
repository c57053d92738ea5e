Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Base of the pieces of a text: a span or a break, each mapped from and back to the service's
''' type.
''' </summary>
<Guid("012d3343-cfa0-472a-9388-328cab84a6cd")>
<ComDefaultInterface(GetType(IBPSBOTextPartItem))>
<ClassInterface(ClassInterfaceType.None)>
Public MustInherit Class TBPSBOTextPartItem
    Implements IBPSBOTextPartItem

    ''' <summary>
    ''' Builds the matching service object from this item: a span with its Text, or an empty break.
    ''' </summary>
    Friend MustOverride Function ToSBOTextPartItem() As SBOServiceDienst.SBOTextPartItem

    ''' <summary>
    ''' Nothing, or an unknown subtype, gives Nothing.
    ''' </summary>
    Friend Shared Function ToBPSBOTextPartItem(ByVal AData As SBOServiceDienst.SBOTextPartItem) As TBPSBOTextPartItem
        ' A span copies only its Text. A break carries no data, so a new empty TBPSBOBreak is
        ' enough.
        If TypeOf AData Is SBOServiceDienst.SBOSpan Then
            Return New TBPSBOSpan With {.Text = CType(AData, SBOServiceDienst.SBOSpan).Text}
        ElseIf TypeOf AData Is SBOServiceDienst.SBOBreak Then
            Return New TBPSBOBreak
        End If
        ' Reached for Nothing and for any other subtype of SBOTextPartItem.
        Return Nothing
    End Function

    ''' <summary>
    ''' The items' texts joined; Nothing entries are left out.
    ''' </summary>
    Friend Shared Function Join(ByVal AItems As IEnumerable(Of TBPSBOTextPartItem)) As String
        ' The join concatenates in list order. For example, span "a", break, span "b" give "a" &
        ' vbCrLf & "b".
        Dim LText As New StringBuilder
        For Each LItem In AItems
            If LItem IsNot Nothing Then LText.Append(LItem.ToString())
        Next
        Return LText.ToString()
    End Function

    ''' <summary>
    ''' A Nothing array gives an empty list. Unknown items become Nothing entries rather than being
    ''' dropped, so the list always has as many entries as the input array. For example, {span,
    ''' unknown, break} gives three entries, the second Nothing.
    ''' </summary>
    Friend Shared Function FromSBO(ByVal AItems As SBOServiceDienst.SBOTextPartItem()) As List(Of TBPSBOTextPartItem)
        Dim LList As New List(Of TBPSBOTextPartItem)
        If AItems IsNot Nothing Then
            For Each LItem In AItems
                LList.Add(ToBPSBOTextPartItem(LItem))
            Next
        End If
        Return LList
    End Function

    ''' <summary>
    ''' This is the fallback for subclasses that do not override it, so they contribute nothing to
    ''' Join.
    ''' </summary>
    Public Overrides Function ToString() As String Implements IBPSBOTextPartItem.ToString
        Return String.Empty
    End Function
End Class

<Guid("e42cd714-1a39-4b1b-a288-2b7e6f5efa9c")>
<ComDefaultInterface(GetType(IBPSBOSpan))>
<ClassInterface(ClassInterfaceType.None)>
Public Class TBPSBOSpan
    Inherits TBPSBOTextPartItem
    Implements IBPSBOSpan

    ''' <summary>
    ''' Can be Nothing. Then ToString returns Nothing, and StringBuilder.Append adds nothing for it.
    ''' </summary>
    Public Property Text As String Implements IBPSBOSpan.Text

    ''' <summary>
    ''' Only Text is carried over, so the round trip through the service type keeps the span
    ''' unchanged.
    ''' </summary>
    Friend Overrides Function ToSBOTextPartItem() As SBOServiceDienst.SBOTextPartItem
        Return New SBOServiceDienst.SBOSpan With {.Text = Text}
    End Function

    Public Overrides Function ToString() As String
        Return Text
    End Function
End Class

<Guid("04a8db9c-a6a1-4f83-961f-6625efc60930")>
<ComDefaultInterface(GetType(IBPSBOTextPartItem))>
<ClassInterface(ClassInterfaceType.None)>
Public Class TBPSBOBreak
    Inherits TBPSBOTextPartItem

    ''' <summary>
    ''' A break has no state, so each call returns a fresh empty service break.
    ''' </summary>
    Friend Overrides Function ToSBOTextPartItem() As SBOServiceDienst.SBOTextPartItem
        Return New SBOServiceDienst.SBOBreak
    End Function

    Public Overrides Function ToString() As String
        ' Each break becomes a Windows line end in the plain long text.
        Return vbCrLf
    End Function
End Class

''' <summary>
''' Fixed text of the catalogue chosen by a domain value (ValueID).
''' </summary>
<Guid("6f1d26de-9318-4d52-b4c0-f337e4400895")>
<ComDefaultInterface(GetType(IBPSBOAlphanumericTextPart))>
<ClassInterface(ClassInterfaceType.None)>
Public Class TBPSBOAlphanumericTextPart
    Inherits TBPSBOTextPart
    Implements IBPSBOAlphanumericTextPart

    ''' <summary>
    ''' Holds the catalogue text for the chosen value in service order, possibly with Nothing
    ''' entries from unknown item types.
    ''' </summary>
    Private ReadOnly _Texts As New List(Of TBPSBOTextPartItem)

    Friend Sub New(ByVal AData As SBOServiceDienst.SBOAlphanumericTextPart)
        MyBase.New(AData)
        ' Keeps the service's ValueId, the domain value that selected this text.
        ValueID = AData.ValueId
        ' FromSBO turns a missing Text array into an empty list.
        _Texts.AddRange(TBPSBOTextPartItem.FromSBO(AData.Text))
    End Sub

    Public Property ValueID As Integer Implements IBPSBOAlphanumericTextPart.ValueID

    ''' <summary>
    ''' The getter returns a copy. The setter clears the list and then casts each item to
    ''' TBPSBOTextPartItem, so items of another implementing class throw.
    ''' </summary>
    Public Property Text As IBPSBOTextPartItem() Implements IBPSBOAlphanumericTextPart.Text
        Get
            Return _Texts.ToArray()
        End Get
        Set(value As IBPSBOTextPartItem())
            _Texts.Clear()
            _Texts.AddRange(value.Cast(Of TBPSBOTextPartItem))
        End Set
    End Property

    Public Sub ClearTexts() Implements IBPSBOAlphanumericTextPart.ClearTexts
        _Texts.Clear()
    End Sub

    ''' <summary>
    ''' Returns the new count. CType throws for an item that is not a TBPSBOTextPartItem.
    ''' </summary>
    Public Function AddTextItem(ByVal AItem As IBPSBOTextPartItem) As Integer Implements IBPSBOAlphanumericTextPart.AddTextItem
        _Texts.Add(CType(AItem, TBPSBOTextPartItem))
        Return _Texts.Count
    End Function

    Public ReadOnly Property TextsCount As Integer Implements IBPSBOAlphanumericTextPart.TextsCount
        Get
            Return _Texts.Count
        End Get
    End Property

    ''' <summary>
    ''' Renders only the texts. ValueID does not appear in the string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return TBPSBOTextPartItem.Join(_Texts)
    End Function
End Class

''' <summary>
''' A number in the text: head text, the editable number (EditableText) and tail text.
''' </summary>
<Guid("08f701bd-7078-4d07-a4cc-a19449eacbad")>
<ComDefaultInterface(GetType(IBPSBONumericTextPart))>
<ClassInterface(ClassInterfaceType.None)>
Public Class TBPSBONumericTextPart
    Inherits TBPSBOTextPart
    Implements IBPSBONumericTextPart

    ''' <summary>
    ''' Head and tail are lists, while the editable number is a single item held in EditableText.
    ''' </summary>
    Private ReadOnly _Heads As New List(Of TBPSBOTextPartItem)
    Private ReadOnly _Tails As New List(Of TBPSBOTextPartItem)

    Friend Sub New(ByVal AData As SBOServiceDienst.SBONumericTextPart)
        MyBase.New(AData)
        _Heads.AddRange(TBPSBOTextPartItem.FromSBO(AData.Head))
        ' EditableText stays Nothing when the service sends none, and also when it sends an
        ' unknown item type.
        If AData.EditableText IsNot Nothing Then EditableText = TBPSBOTextPartItem.ToBPSBOTextPartItem(AData.EditableText)
        _Tails.AddRange(TBPSBOTextPartItem.FromSBO(AData.Tail))
    End Sub

    Public Property Head As IBPSBOTextPartItem() Implements IBPSBONumericTextPart.Head
        Get
            Return _Heads.ToArray()
        End Get
        Set(value As IBPSBOTextPartItem())
            _Heads.Clear()
            _Heads.AddRange(value.Cast(Of TBPSBOTextPartItem))
        End Set
    End Property

    Public Sub ClearHeads() Implements IBPSBONumericTextPart.ClearHeads
        _Heads.Clear()
    End Sub

    Public Function AddHeadItem(ByVal AItem As IBPSBOTextPartItem) As Integer Implements IBPSBONumericTextPart.AddHeadItem
        _Heads.Add(CType(AItem, TBPSBOTextPartItem))
        Return _Heads.Count
    End Function

    Public ReadOnly Property HeadsCount As Integer Implements IBPSBONumericTextPart.HeadsCount
        Get
            Return _Heads.Count
        End Get
    End Property

    ''' <summary>
    ''' A single item, unlike TBPSBOComplementTextPart, whose editable text is a list.
    ''' </summary>
    Public Property EditableText As IBPSBOTextPartItem Implements IBPSBONumericTextPart.EditableText

    Public Property Tail As IBPSBOTextPartItem() Implements IBPSBONumericTextPart.Tail
        Get
            Return _Tails.ToArray()
        End Get
        Set(value As IBPSBOTextPartItem())
            _Tails.Clear()
            _Tails.AddRange(value.Cast(Of TBPSBOTextPartItem))
        End Set
    End Property

    Public Sub ClearTails() Implements IBPSBONumericTextPart.ClearTails
        _Tails.Clear()
    End Sub

    Public Function AddTailItem(ByVal AItem As IBPSBOTextPartItem) As Integer Implements IBPSBONumericTextPart.AddTailItem
        _Tails.Add(CType(AItem, TBPSBOTextPartItem))
        Return _Tails.Count
    End Function

    ''' <summary>
    ''' Index is zero-based, and a value outside 0 to TailsCount - 1 throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public ReadOnly Property TailItem(ByVal Index As Integer) As IBPSBOTextPartItem Implements IBPSBONumericTextPart.TailItem
        Get
            Return _Tails(Index)
        End Get
    End Property

    Public ReadOnly Property TailsCount As Integer Implements IBPSBONumericTextPart.TailsCount
        Get
            Return _Tails.Count
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' Head, number and tail are concatenated with no separator, so spacing must come from the
        ' items. For example, head "mind. ", number "20" and tail " cm" give "mind. 20 cm". A
        ' missing number gives "mind.  cm".
        Return TBPSBOTextPartItem.Join(_Heads) & If(EditableText Is Nothing, "", EditableText.ToString()) & TBPSBOTextPartItem.Join(_Tails)
    End Function
End Class

''' <summary>
''' Text the planner or bidder completes: head text, the editable text and tail text.
''' </summary>
<Guid("8f0deecc-1cf5-4203-90f2-979eaeeec240")>
<ComDefaultInterface(GetType(IBPSBOComplementTextPart))>
<ClassInterface(ClassInterfaceType.None)>
Public Class TBPSBOComplementTextPart
    Inherits TBPSBOTextPart
    Implements IBPSBOComplementTextPart

    Private ReadOnly _Heads As New List(Of TBPSBOTextPartItem)
    ''' <summary>
    ''' Unlike the numeric part, the completed text may consist of several items, for example spans
    ''' separated by breaks.
    ''' </summary>
    Private ReadOnly _EditableTexts As New List(Of TBPSBOTextPartItem)
    Private ReadOnly _Tails As New List(Of TBPSBOTextPartItem)

    Friend Sub New(ByVal AData As SBOServiceDienst.SBOComplementTextPart)
        MyBase.New(AData)
        _Heads.AddRange(TBPSBOTextPartItem.FromSBO(AData.Head))
        ' Each of the three service arrays may be missing and then yields an empty list.
        _EditableTexts.AddRange(TBPSBOTextPartItem.FromSBO(AData.EditableText))
        _Tails.AddRange(TBPSBOTextPartItem.FromSBO(AData.Tail))
    End Sub

    Public Property Head As IBPSBOTextPartItem() Implements IBPSBOComplementTextPart.Head
        Get
            Return _Heads.ToArray()
        End Get
        Set(value As IBPSBOTextPartItem())
            _Heads.Clear()
            _Heads.AddRange(value.Cast(Of TBPSBOTextPartItem))
        End Set
    End Property

    Public Sub ClearHeads() Implements IBPSBOComplementTextPart.ClearHeads
        _Heads.Clear()
    End Sub

    Public Function AddHeadItem(ByVal AItem As IBPSBOTextPartItem) As Integer Implements IBPSBOComplementTextPart.AddHeadItem
        _Heads.Add(CType(AItem, TBPSBOTextPartItem))
        Return _Heads.Count
    End Function

    Public ReadOnly Property HeadsCount As Integer Implements IBPSBOComplementTextPart.HeadsCount
        Get
            Return _Heads.Count
        End Get
    End Property

    ''' <summary>
    ''' The getter returns a copy. The setter clears and then casts, like Head and Tail.
    ''' </summary>
    Public Property EditableText As IBPSBOTextPartItem() Implements IBPSBOComplementTextPart.EditableText
        Get
            Return _EditableTexts.ToArray()
        End Get
        Set(value As IBPSBOTextPartItem())
            _EditableTexts.Clear()
            _EditableTexts.AddRange(value.Cast(Of TBPSBOTextPartItem))
        End Set
    End Property

    Public Sub ClearEditableTexts() Implements IBPSBOComplementTextPart.ClearEditableTexts
        _EditableTexts.Clear()
    End Sub

    Public Function AddEditableTextItem(ByVal AItem As IBPSBOTextPartItem) As Integer Implements IBPSBOComplementTextPart.AddEditableTextItem
        _EditableTexts.Add(CType(AItem, TBPSBOTextPartItem))
        Return _EditableTexts.Count
    End Function

    ''' <summary>
    ''' Index is zero-based, and a value outside 0 to EditableTextsCount - 1 throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public ReadOnly Property EditableTextItem(ByVal Index As Integer) As IBPSBOTextPartItem Implements IBPSBOComplementTextPart.EditableTextItem
        Get
            Return _EditableTexts(Index)
        End Get
    End Property

    Public ReadOnly Property EditableTextsCount As Integer Implements IBPSBOComplementTextPart.EditableTextsCount
        Get
            Return _EditableTexts.Count
        End Get
    End Property

    Public Property Tail As IBPSBOTextPartItem() Implements IBPSBOComplementTextPart.Tail
        Get
            Return _Tails.ToArray()
        End Get
        Set(value As IBPSBOTextPartItem())
            _Tails.Clear()
            _Tails.AddRange(value.Cast(Of TBPSBOTextPartItem))
        End Set
    End Property

    Public Sub ClearTails() Implements IBPSBOComplementTextPart.ClearTails
        _Tails.Clear()
    End Sub

    Public Function AddTailItem(ByVal AItem As IBPSBOTextPartItem) As Integer Implements IBPSBOComplementTextPart.AddTailItem
        _Tails.Add(CType(AItem, TBPSBOTextPartItem))
        Return _Tails.Count
    End Function

    Public ReadOnly Property TailItem(ByVal Index As Integer) As IBPSBOTextPartItem Implements IBPSBOComplementTextPart.TailItem
        Get
            Return _Tails(Index)
        End Get
    End Property

    Public ReadOnly Property TailsCount As Integer Implements IBPSBOComplementTextPart.TailsCount
        Get
            Return _Tails.Count
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' The three lists are joined in order with no separator. For example, head "Farbe: ",
        ' editable "weiß" and an empty tail give "Farbe: weiß".
        Return TBPSBOTextPartItem.Join(_Heads) & TBPSBOTextPartItem.Join(_EditableTexts) & TBPSBOTextPartItem.Join(_Tails)
    End Function
End Class

''' <summary>
''' Structuring text of the group that refers to no property.
''' </summary>
<Guid("7dde9d5a-a498-4ee0-895c-baf457ff2ed4")>
<ComDefaultInterface(GetType(IBPSBOStructurTextPart))>
<ClassInterface(ClassInterfaceType.None)>
Public Class TBPSBOStructurTextPart
    Inherits TBPSBOTextPartBase
    Implements IBPSBOStructurTextPart

    ''' <summary>
    ''' Holds the heading text in service order, possibly with Nothing entries from unknown item
    ''' types.
    ''' </summary>
    Private ReadOnly _Texts As New List(Of TBPSBOTextPartItem)

    ''' <summary>
    ''' No data from AData is passed to the base class, and only its Text array is taken over.
    ''' </summary>
    Friend Sub New(ByVal AData As SBOServiceDienst.SBOStructureTextPart)
        _Texts.AddRange(TBPSBOTextPartItem.FromSBO(AData.Text))
    End Sub

    Public Property Text As IBPSBOTextPartItem() Implements IBPSBOStructurTextPart.Text
        Get
            Return _Texts.ToArray()
        End Get
        Set(value As IBPSBOTextPartItem())
            _Texts.Clear()
            _Texts.AddRange(value.Cast(Of TBPSBOTextPartItem))
        End Set
    End Property

    Public Sub ClearTexts() Implements IBPSBOStructurTextPart.ClearTexts
        _Texts.Clear()
    End Sub

    ''' <summary>
    ''' Returns the new count. An item that is not a TBPSBOTextPartItem throws InvalidCastException.
    ''' </summary>
    Public Function AddTextItem(ByVal AItem As IBPSBOTextPartItem) As Integer Implements IBPSBOStructurTextPart.AddTextItem
        _Texts.Add(CType(AItem, TBPSBOTextPartItem))
        Return _Texts.Count
    End Function

    Public ReadOnly Property TextsCount As Integer Implements IBPSBOStructurTextPart.TextsCount
        Get
            Return _Texts.Count
        End Get
    End Property

    ''' <summary>
    ''' A structure part renders only its texts, with breaks as CR LF.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return TBPSBOTextPartItem.Join(_Texts)
    End Function
End Class
