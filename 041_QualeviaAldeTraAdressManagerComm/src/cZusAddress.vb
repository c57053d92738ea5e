''' <summary>
''' Holds a type ID, a type label and a Name1 value for binding. The setters for TypBezeichnung and
''' Name1 call the inherited OnPropertyChanging before storing the value and OnPropertyChanged after
''' it, so bound listeners see both sides of the change. TypAdrID is stored without either call, so
''' a change to it alone notifies no one.
''' </summary>
Public Class cZusAddress
    Inherits Common.BindingObjectBase

    Private intfTypAdrID As Integer
    Private strfTypBezeichnung As String
    Private strfName1 As String

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property TypAdrID As Integer
        Get
            Return Me.intfTypAdrID
        End Get
        Set(ByVal value As Integer)
            Me.intfTypAdrID = value
        End Set
    End Property

    Public Property TypBezeichnung As String
        Get
            Return Me.strfTypBezeichnung
        End Get
        Set(ByVal value As String)
            ' Behavior, um auftretende Events auszulösen
            Me.OnPropertyChanging("TypBezeichnung")
            Me.strfTypBezeichnung = value
            Me.OnPropertyChanged("TypBezeichnung")
            ' Ende Behavior
        End Set
    End Property

    Public Property Name1 As String
        Get
            Return Me.strfName1
        End Get
        Set(ByVal value As String)
            ' Behavior, um auftretende Events auszulösen
            Me.OnPropertyChanging("Name1")
            Me.strfName1 = value
            Me.OnPropertyChanged("Name1")
            ' Ende Behavior
        End Set
    End Property
End Class
