''' <summary>
''' Holds the values a caller sets before the dialog opens (a key, a region ID and an edit flag) and
''' lets code inside this assembly notify COM clients through the DataAvail event. The ComClass
''' attribute exposes the properties and the event to COM under the three fixed GUIDs. Because
''' SendDataAvailable is Friend, COM clients can handle the event but cannot raise it.
''' </summary>
<ComClass(TBPBIMSetData.ClassId, TBPBIMSetData.InterfaceId, TBPBIMSetData.EventsId)> _
Public Class TBPBIMSetData

#Region "COM-GUIDs"
    ''' <summary>
    ''' These GUIDs are the class's COM identity, so changing any of them breaks clients registered
    ''' against the old values.
    ''' </summary>
    Public Const ClassId As String = "07ab08aa-5c21-47ac-b61f-d3b397a814a1"
    Public Const InterfaceId As String = "7e5f2d8f-65ce-4c36-a185-a6ea9804f1e5"
    Public Const EventsId As String = "e4c4de10-1a54-434e-ad73-246f359ba68f"
#End Region

    Private _Edit As Boolean = False
    Private _BIMKey As String = String.Empty
    Private _RegionID As String = String.Empty
    Private _BuildModal As Boolean = True

    Public Delegate Sub TDataAvailableDelegate(ByVal AAvailable As Integer)
    Public Event DataAvail As TDataAvailableDelegate

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property BIMKey As String
        Get
            Return _BIMKey
        End Get
        Set(value As String)
            _BIMKey = value
        End Set
    End Property

    Public Property RegionID As String
        Get
            Return _RegionID
        End Get
        Set(value As String)
            _RegionID = value
        End Set
    End Property

    ''' <summary>
    ''' TfrmGUI reads this flag to decide between closing with OK on the callback URL and raising
    ''' DataAvail while staying open.
    ''' </summary>
    Public Property Edit As Boolean
        Get
            Return _Edit
        End Get
        Set(value As Boolean)
            _Edit = value
        End Set
    End Property

    Friend Sub SendDataAvailable(ByVal ARequest As Integer)
        Try
            ' DataAvailEvent is the delegate field VB creates for DataAvail; it is Nothing while
            ' no handler is attached. Any exception a handler throws is swallowed below.
            If Not IsNothing(DataAvailEvent) Then
                RaiseEvent DataAvail(ARequest)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
