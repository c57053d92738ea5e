Option Explicit On
Option Strict On

''' <summary>
''' A node of the item tree that places an item (Element) at one point of the structure: the node has
''' its own level and children, while number, short text, type and note are the item's own, so an item
''' used at several places shows the same texts everywhere.
''' </summary>
Public Class ClassEleItemStruktur
    Implements IClassEleItem

    Private mvarEleItems As New List(Of IClassEleItem)

    Public Property Element As ClassEleItem

    Public Property Nummer As String Implements IClassEleItem.Nummer
        Get
            Return Element.Nummer
        End Get
        Set(value As String)
            Element.Nummer = value
        End Set
    End Property

    Public Property KurzText As String Implements IClassEleItem.KurzText
        Get
            Return Element.KurzText
        End Get
        Set(value As String)
            Element.KurzText = value
        End Set
    End Property

    Public Property Typ As String Implements IClassEleItem.Typ
        Get
            Return Element.Typ
        End Get
        Set(value As String)
            Element.Typ = value
        End Set
    End Property

    Public Property Hinweistext As String Implements IClassEleItem.Hinweistext
        Get
            Return Element.Hinweistext
        End Get
        Set(value As String)
            Element.Hinweistext = value
        End Set
    End Property

    Public Property Level As Integer Implements IClassEleItem.Level
    Public Property ParentElement As IClassEleItem Implements IClassEleItem.ParentElement

    Public Property EleItems As List(Of IClassEleItem) Implements IClassEleItem.EleItems
        Get
            Return mvarEleItems
        End Get
        Set(value As List(Of IClassEleItem))
            mvarEleItems = value
        End Set
    End Property

    ''' <summary>Adds a child one level below this node, as ClassEleItem.Add does.</summary>
    Public Sub Add(newEle As IClassEleItem) Implements IClassEleItem.Add
        mvarEleItems.Add(newEle)
        newEle.Level = Level + 1
    End Sub

    Public Function Clone() As Object Implements IClassEleItem.Clone
        Return MemberwiseClone()
    End Function

    Public Property IsSelfDirty As Boolean Implements IClassEleItem.IsSelfDirty
        Get
            Return IsNew OrElse IsDeleted
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Public Property IsDeleted As Boolean Implements IClassEleItem.IsDeleted
    Public Property IsNew As Boolean Implements IClassEleItem.IsNew

    Public ReadOnly Property IsDirty As Boolean Implements IClassEleItem.IsDirty
        Get
            Return IsNew OrElse IsDeleted
        End Get
    End Property

    Public Property ID As Integer Implements IClassEleItem.ID
    Public Property GUID As String Implements IClassEleItem.GUID
End Class
