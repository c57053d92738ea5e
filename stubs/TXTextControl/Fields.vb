' Stand-in for TX Text Control: text fields, application fields, page number fields and their
' collections. A field is a range of the text (Start counts from 1) that keeps its place while
' the text around it changes; its Text property reads and replaces that range.
Imports System.Collections

Public Class TextField
    Friend Body As TextBody
    Private _Start As Integer
    Private _Length As Integer
    Private _Text As String = ""
    Friend Updating As Boolean

    Public Property ID As Integer
    Friend Name As String = ""
    Public Property Editable As Boolean = True
    Public Property Deleteable As Boolean = True
    Public Property IsSpellCheckingEnabled As Boolean = True
    Public Property DoubledInputPosition As Boolean
    Public Property ShowActivated As Boolean

    Public Sub New()
    End Sub

    Friend Sub New(ByVal text As String)
        _Text = text
    End Sub

    Friend Overridable ReadOnly Property Kind As String
        Get
            Return "T"
        End Get
    End Property

    ''' <summary>Puts the input position at the field and scrolls it into view.</summary>
    Public Sub ScrollTo()
        If Body Is Nothing Then Return
        Body.Box.Select(Math.Max(0, _Start - 1), 0)
        Body.Box.ScrollToCaret()
    End Sub

    Friend Sub Attach(ByVal body As TextBody, ByVal start As Integer, ByVal length As Integer)
        Me.Body = body
        Place(start, length)
    End Sub

    Friend Sub Place(ByVal start As Integer, ByVal length As Integer)
        _Start = start
        _Length = length
    End Sub

    ''' <summary>The first character of the field, counted from 1.</summary>
    Public ReadOnly Property Start As Integer
        Get
            Return _Start
        End Get
    End Property

    Public ReadOnly Property Length As Integer
        Get
            Return If(Body Is Nothing, _Text.Length, _Length)
        End Get
    End Property

    Public Property Text As String
        Get
            If Body Is Nothing Then Return _Text
            Dim boxText As String = Body.Box.Text
            Dim first As Integer = Math.Min(_Start - 1, boxText.Length)
            Return boxText.Substring(Math.Max(0, first), Math.Max(0, Math.Min(_Length, boxText.Length - first)))
        End Get
        Set(value As String)
            If value Is Nothing Then value = ""
            _Text = value
            If Body Is Nothing Then Return
            Updating = True
            Try
                Body.ReplaceRange(_Start - 1, _Length, value)
            Finally
                Updating = False
            End Try
            ' The other fields behind it were moved by the body's tracking of the change.
            Body.ResetTracking()
            _Length = value.Length
        End Set
    End Property
End Class

''' <summary>A field of a named type with parameters, as form fields are.</summary>
Public Class ApplicationField
    Inherits TextField

    Friend TypeName As String = ""
    Friend Parameters As String() = New String() {}

    Public Sub New()
    End Sub

    Friend Overrides ReadOnly Property Kind As String
        Get
            Return "A"
        End Get
    End Property
End Class

''' <summary>A field that shows the number of the page it stands on.</summary>
Public Class PageNumberField
    Inherits TextField

    Public Sub New()
        ' The text is fixed at 1 when the field is made and is never brought up to date with the
        ' page, whereas TX Text Control shows the number of the page on which the field stands.
        MyBase.New("1")
    End Sub

    Friend Overrides ReadOnly Property Kind As String
        Get
            Return "P"
        End Get
    End Property
End Class

''' <summary>The fields of one kind in a document part.</summary>
Public Class TextFieldCollectionBase
    Implements IEnumerable

    Friend ReadOnly Owner As Func(Of TextBody)
    Private ReadOnly _Kind As Type

    Friend Sub New(ByVal owner As Func(Of TextBody), ByVal kind As Type)
        Me.Owner = owner
        _Kind = kind
    End Sub

    Friend Function Items() As List(Of TextField)
        Return Owner().Fields.Where(Function(f) _Kind.IsInstanceOfType(f) AndAlso (_Kind IsNot GetType(TextField) OrElse f.GetType() Is GetType(TextField))).ToList()
    End Function

    Public ReadOnly Property Count As Integer
        Get
            Return Items().Count
        End Get
    End Property

    ''' <summary>Inserts the field at the current input position.</summary>
    Friend Function AddField(ByVal field As TextField) As Boolean
        Dim body As TextBody = Owner()
        If field.Body IsNot Nothing Then Return False
        Dim start As Integer = body.Box.SelectionStart
        Dim text As String = field.Text
        body.Box.SelectionLength = 0
        body.Box.SelectedText = text
        body.ResetTracking()
        For Each other As TextField In body.Fields
            If other.Start - 1 >= start Then other.Place(other.Start + text.Length, other.Length)
        Next
        field.Attach(body, start + 1, text.Length)
        body.Fields.Add(field)
        body.Document?.Owner?.OnFieldCreated(field)
        Return True
    End Function

    ''' <summary>Removes the field and its text.</summary>
    Friend Function RemoveField(ByVal field As TextField) As Boolean
        Dim body As TextBody = Owner()
        If Not body.Fields.Contains(field) Then Return False
        field.Text = ""
        body.Fields.Remove(field)
        field.Body = Nothing
        body.Document?.Owner?.OnFieldDeleted(field)
        Return True
    End Function

    ''' <summary>The field at the current input position, or Nothing.</summary>
    Friend Function FieldAtInput() As TextField
        Dim body As TextBody = Owner()
        Dim position As Integer = body.Box.SelectionStart + 1
        For Each field As TextField In Items()
            If position >= field.Start AndAlso position <= field.Start + field.Length Then Return field
        Next
        Return Nothing
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return New TextFieldEnumerator(Items())
    End Function

    Public Class TextFieldEnumerator
        Implements IEnumerator
        Private ReadOnly _Items As List(Of TextField)
        Private _Index As Integer = -1
        Friend Sub New(ByVal items As List(Of TextField))
            _Items = items
        End Sub
        Public ReadOnly Property Current As Object Implements IEnumerator.Current
            Get
                Return _Items(_Index)
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            _Index += 1
            Return _Index < _Items.Count
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            _Index = -1
        End Sub
    End Class
End Class

Public Class TextFieldCollection
    Inherits TextFieldCollectionBase

    Friend Sub New(ByVal owner As Func(Of TextBody))
        MyBase.New(owner, GetType(TextField))
    End Sub

    Public Function Add(ByVal textField As TextField) As Boolean
        Return AddField(textField)
    End Function

    Public Function Remove(ByVal textField As TextField) As Boolean
        Return RemoveField(textField)
    End Function

    ''' <summary>The field at the current input position.</summary>
    Public Function GetItem() As TextField
        Return FieldAtInput()
    End Function

    ''' <summary>The field with this identifier.</summary>
    Public Function GetItem(ByVal id As Integer) As TextField
        Return Items().FirstOrDefault(Function(f) f.ID = id)
    End Function
End Class

Public Class ApplicationFieldCollection
    Inherits TextFieldCollectionBase

    Friend Sub New(ByVal owner As Func(Of TextBody))
        MyBase.New(owner, GetType(ApplicationField))
    End Sub

    Public Function Add(ByVal applicationField As ApplicationField) As Boolean
        Return AddField(applicationField)
    End Function

    Public Function Remove(ByVal applicationField As ApplicationField) As Boolean
        Return RemoveField(applicationField)
    End Function
End Class

Public Class PageNumberFieldCollection
    Inherits TextFieldCollectionBase

    Friend Sub New(ByVal owner As Func(Of TextBody))
        MyBase.New(owner, GetType(PageNumberField))
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As PageNumberField
        Get
            Return CType(Items()(index), PageNumberField)
        End Get
    End Property

    Public Function Remove(ByVal pageNumberField As PageNumberField) As Boolean
        Return RemoveField(pageNumberField)
    End Function
End Class

Namespace DocumentServer.Fields
    ''' <summary>A check box form field over an application field; its state is kept in the field's parameters.</summary>
    Public Class FormCheckBox
        Public ReadOnly Property ApplicationField As ApplicationField

        Public Sub New()
            Me.New(New ApplicationField With {.TypeName = "FORMCHECKBOX", .Parameters = New String() {"0", ""}})
        End Sub

        Public Sub New(ByVal applicationField As ApplicationField)
            Me.ApplicationField = applicationField
            If applicationField.Parameters Is Nothing OrElse applicationField.Parameters.Length < 2 Then
                applicationField.Parameters = New String() {"0", ""}
            End If
        End Sub

        Public Property Checked As Boolean
            Get
                Return ApplicationField.Parameters(0) = "1"
            End Get
            Set(value As Boolean)
                ApplicationField.Parameters(0) = If(value, "1", "0")
            End Set
        End Property

        Public Property StatusText As String
            Get
                Return ApplicationField.Parameters(1)
            End Get
            Set(value As String)
                ApplicationField.Parameters(1) = value
            End Set
        End Property

        Public Property Text As String
            Get
                Return ApplicationField.Text
            End Get
            Set(value As String)
                ApplicationField.Text = value
            End Set
        End Property
    End Class
End Namespace
