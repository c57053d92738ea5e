Namespace bpEleKat
''' <summary>
''' Base of every catalogue item (ClassInnerItem): its GUID, its state for saving (new, dirty,
''' deleted, loaded completely), its child containers (Children) and the containers that place the
''' item in the tree (Containers). One item can stand under several containers.
''' </summary>
<Serializable()>
Public MustInherit Class ClassInnerBasis
    Protected _isNew As Boolean = True
    Private _isDirty As Boolean
    Private _isDeleted As Boolean
    Private _isLoadedComplete As Boolean = True
    Private _GUID As String = System.Guid.NewGuid().ToString()
    Private _Children As New List(Of ClassContainer)
    Private _Containers As New List(Of ClassContainer)

    Public Property GUID As String
        Get
            Return _GUID
        End Get
        Set(value As String)
            _GUID = value
        End Set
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

    ''' <summary>
    ''' False while the children of this item are still to be read from the database
    ''' (ClassElementKatalog.LoadSubElementeFromDB).
    ''' </summary>
    Public Property isLoadedComplete As Boolean
        Get
            Return _isLoadedComplete
        End Get
        Set(value As Boolean)
            _isLoadedComplete = value
        End Set
    End Property

    Public ReadOnly Property Children As List(Of ClassContainer)
        Get
            Return _Children
        End Get
    End Property

    Public ReadOnly Property Containers As List(Of ClassContainer)
        Get
            Return _Containers
        End Get
    End Property

    ''' <summary>
    ''' A change of an item that is already stored makes it dirty, so the next save writes it. A new
    ''' item is written anyway, and the values set while an item is loaded leave it clean.
    ''' </summary>
    Public Sub MarkDirty()
        If Not _isNew Then _isDirty = True
    End Sub

    ''' <summary>
    ''' Appends the container as the last child of this item.
    ''' </summary>
    Public Sub Add(container As ClassContainer)
        Insert(_Children.Count, container)
    End Sub

    ''' <summary>
    ''' Places the container at idx among the children: this item becomes its parent, and its item
    ''' counts it among its containers.
    ''' </summary>
    Public Sub Insert(idx As Integer, container As ClassContainer)
        _Children.Insert(idx, container)
        container.ParentItem = CType(Me, ClassInnerItem)
        If container.Item IsNot Nothing AndAlso Not container.Item.Containers.Contains(container) Then
            container.Item.Containers.Add(container)
        End If
    End Sub

    ''' <summary>
    ''' A copy of this item as a new item with a new GUID, placed nowhere. Its children are new
    ''' containers (same factor and status) of the same child items.
    ''' </summary>
    Public Function Clone() As Object
        Return CopyItem(False)
    End Function

    ''' <summary>
    ''' Like Clone, but the child items are copied too, down the whole subtree.
    ''' </summary>
    Public Function DeepClone() As Object
        Return CopyItem(True)
    End Function

    Private Function CopyItem(deep As Boolean) As ClassInnerBasis
        Dim copy As ClassInnerBasis = CType(MemberwiseClone(), ClassInnerBasis)
        copy._GUID = System.Guid.NewGuid().ToString()
        copy._isNew = True
        copy._isDirty = False
        copy._isDeleted = False
        copy._Children = New List(Of ClassContainer)
        copy._Containers = New List(Of ClassContainer)
        For Each child As ClassContainer In _Children
            Dim childCopy As New ClassContainer
            childCopy.Faktor = child.Faktor
            childCopy.PosStatus = child.PosStatus
            If deep AndAlso child.Item IsNot Nothing Then
                childCopy.Item = CType(child.Item.DeepClone(), ClassInnerItem)
            Else
                childCopy.Item = child.Item
            End If
            copy.Add(childCopy)
        Next
        Return copy
    End Function
End Class
End Namespace
