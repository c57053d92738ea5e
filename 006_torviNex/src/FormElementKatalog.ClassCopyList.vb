' Extends the ribbon form with two event-bound ribbon controls and two delegate signatures. It
' also defines a holder that keeps a list of catalog containers together with a nesting level and
' a parent item, and can report the list's highest element type and a joined string of its GUIDs.
Partial Class FormElementKatalog
    Inherits C1.Win.C1Ribbon.C1RibbonForm

    Private WithEvents RibbonButtonInfoElekat As C1.Win.C1Ribbon.RibbonButton
    Private WithEvents RibbonMenuHelp As C1.Win.C1Ribbon.RibbonMenu

    Private Delegate Sub delegateBringWindowToFront()
    Private Delegate Sub delegateTakeClipPos(targetRow As Integer)
End Class

Friend Class ClassCopyList

    Sub New(eleList As List(Of bpEleKatBase.bpEleKat.ClassContainer), level As Integer, parentElement As bpEleKatBase.bpEleKat.ClassInnerItem)
        Me.ElementList = eleList
        Me.Level = level
        Me.ParentElement = parentElement
    End Sub

    ''' <summary>
    ''' Starts from a new ClassInnerPosition, so an empty list returns that object; any item whose
    ''' type is GreaterThan the current result replaces it.
    ''' </summary>
    Public Function MaxTyp() As bpEleKatBase.bpEleKat.ClassInnerItem
        Dim result As bpEleKatBase.bpEleKat.ClassInnerItem = New bpEleKatBase.bpEleKat.ClassInnerPosition
        For Each x As bpEleKatBase.bpEleKat.ClassContainer In ElementList
            If bpEleKatBase.bpEleKat.ClassElementSubTyp.GreaterThan(x.Item.Typ, result.Typ) Then
                result = x.Item
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Every GUID, including the last, is followed by a semicolon, so an empty list yields an empty
    ''' string.
    ''' </summary>
    Public Function GetGUIDs() As String
        Dim result As String = ""
        For Each x As bpEleKatBase.bpEleKat.ClassContainer In _elementList
            result &= x.InnerGUID & ";"
        Next
        Return result
    End Function
    Public Property Level As Integer
    Public Property ParentElement As bpEleKatBase.bpEleKat.ClassInnerItem
    Public Property ElementList As List(Of bpEleKatBase.bpEleKat.ClassContainer)
End Class
