Namespace bpEleKat
''' <summary>
''' Base of a tree node (ClassContainer): its own GUID and the item it places in the tree.
''' </summary>
<Serializable()>
Public MustInherit Class ClassContainerBasis
    Private _GUID As String = System.Guid.NewGuid().ToString()
    Protected _Item As ClassInnerItem

    Public Property GUID As String
        Get
            Return _GUID
        End Get
        Set(value As String)
            _GUID = value
        End Set
    End Property

    Public Overridable Property Item As ClassInnerItem
        Get
            Return _Item
        End Get
        Set(value As ClassInnerItem)
            _Item = value
        End Set
    End Property

    ''' <summary>
    ''' The GUID of the item, Nothing while there is none.
    ''' </summary>
    Public ReadOnly Property InnerGUID As String
        Get
            If _Item Is Nothing Then Return Nothing
            Return _Item.GUID
        End Get
    End Property
End Class
End Namespace
