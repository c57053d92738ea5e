' Exposes a SOAP service client to COM callers through a facade plus a set of data-transfer
' classes. TSBOProxy creates one TSBOProxyFriend on first use, passing it the FUser and FPassword
' values of that moment. It forwards session, region, GUI, data-retrieval and batch-compute calls
' to that object, and drops it after a successful EndSession. TBPSBOGroupDescription converts
' between the service's group and property types and wrapper lists of TBPSBOProperty. TGetDataData
' and TBatchComputeOutputData wrap service results, TBatchComputeInputData turns its descriptions
' back into a service array, and TSetDataGuiData either raises DataAvailable or posts a message
' when no handler is attached.
Imports System.Runtime.InteropServices
Imports bp_Runtime
Imports bp_SBOClientLibrary.SBOServiceDienst


#Region " TSBOProxy "
''' <summary>
''' COM-creatable facade whose public members all go through the lazily built ProxyFriend, so
''' reading any property can create the inner object.
''' </summary>
<ComClass(TSBOProxy.ClassId, TSBOProxy.InterfaceId, TSBOProxy.EventsId), ComVisible(True)>
Public Class TSBOProxy
  Implements IDisposable

#Region " COM-GUIDs "
  ''' <summary>
  ''' These GUIDs form the COM identity of the class and interfaces; changing them breaks clients
  ''' registered against the old values.
  ''' </summary>
  Public Const ClassId As String = "32c47c14-da3c-4d0f-a01a-ddf7d9481eb8"
  Public Const InterfaceId As String = "e38cdc32-89b1-4c33-b241-3b60e2c57535"
  Public Const EventsId As String = "1163e4b3-65c6-4757-ad4a-b62fe06cad0d"
#End Region

  Public Sub New()
    MyBase.New()
  End Sub

#Region " TSBOProxy "
  ''' <summary>
  ''' Holds the inner object from first access until a successful EndSession, when it is set back to
  ''' Nothing.
  ''' </summary>
  Private FProxyFriend As TSBOProxyFriend

  Private ReadOnly Property ProxyFriend() As TSBOProxyFriend
    Get
      If FProxyFriend Is Nothing Then
        ' FUser and FPassword are read only here, at creation; changing them afterwards does not
        ' reach an existing friend, whereas SetLoginData forwards new values to it.
        FProxyFriend = New TSBOProxyFriend(FUser, FPassword)
      End If
      Return FProxyFriend
    End Get
  End Property

  ''' <summary>
  ''' Read only when ProxyFriend is first built after construction or after a successful EndSession.
  ''' </summary>
  Public Property FUser() As String

  Public Property FPassword() As String

  Public ReadOnly Property CallBackUrl() As String
    Get
      Return ProxyFriend.CallBackUrl
    End Get
  End Property

  Public Property GuiUrl() As String
    Get
      Return ProxyFriend.GuiUrl
    End Get
    Set(value As String)
      ProxyFriend.GuiUrl = value
    End Set
  End Property

  Public ReadOnly Property SessionID() As String
    Get
      ' The friend's SessionID is converted to text so COM callers receive a string.
      Return ProxyFriend.SessionID.ToString
    End Get
  End Property

  ''' <summary>
  ''' Gives code inside this assembly direct access to the SOAP client the friend holds.
  ''' </summary>
  Friend ReadOnly Property Service() As SBOServiceDienst.SBOServiceSoapClient
    Get
      Return ProxyFriend.Service
    End Get
  End Property

  Public Sub SetServiceUrl(AUrl As String)
    ProxyFriend.SetServiceUrl(AUrl)
  End Sub

  Public Sub SetLoginData(AUser As String, APassword As String)
    ProxyFriend.SetLoginData(AUser, APassword)
  End Sub

  Public Function BeginSession(ALanguage As Integer) As Boolean
    Return ProxyFriend.BeginSession(ALanguage)
  End Function

  Public Function EndSession() As Boolean
    Dim Erg As Boolean = ProxyFriend.EndSession()
    ' Only a successful end discards the friend; after a failed end the same object, and its
    ' session, stays in use. The next call after a success builds a new friend with the current
    ' FUser and FPassword.
    If Erg Then
      FProxyFriend = Nothing
    End If
    Return Erg
  End Function

  Public Function SetCurrentRegion(ARegionID As String) As Boolean
    Return ProxyFriend.SetCurrentRegion(ARegionID)
  End Function

  ''' <summary>
  ''' Same call as StartGUI; both pass the data to SetDataAndShowGUI.
  ''' </summary>
  Public Function SetDataGui(AData As TSetDataGuiData) As Boolean
    Return ProxyFriend.SetDataAndShowGUI(AData)
  End Function

  Public Function StartGUI(AData As TSetDataGuiData) As Boolean
    Return ProxyFriend.SetDataAndShowGUI(AData)
  End Function

  ''' <summary>
  ''' ByRef lets the friend replace the caller's object with one built from the service result.
  ''' </summary>
  Public Function GetData(ByRef AData As TGetDataData) As Boolean
    Return ProxyFriend.GetData(AData)
  End Function

  ''' <summary>
  ''' The input goes to the friend, and AOutput is ByRef so it can be replaced with the computed
  ''' result.
  ''' </summary>
  Public Function BatchCompute(AInput As TBatchComputeInputData, ByRef AOutput As TBatchComputeOutputData) As Boolean

    Return ProxyFriend.BatchCompute(AInput, AOutput)
  End Function

#Region " IDisposable Support "
  Private disposedValue As Boolean

  ' IDisposable
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not disposedValue Then
    End If
    disposedValue = True
  End Sub

  ' This code added by Visual Basic to correctly implement the disposable pattern.
  <System.Runtime.InteropServices.ComVisible(False)>
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub
#End Region

#End Region

End Class
#End Region

#Region " SetDataGuiData "
''' <summary>
''' COM-visible class exposed only through ISetDataGuiData, with ISetDataGuiDataEvents as its event
''' source.
''' </summary>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.None)>
<ComDefaultInterface(GetType(ISetDataGuiData))>
<ComSourceInterfaces(GetType(ISetDataGuiDataEvents))>
<Guid("BF40BB2F-9E90-4DAF-B041-0FB15B254DBC")>
Public Class TSetDataGuiData
  Implements ISetDataGuiData

  Public Sub New()
    _GroupDescription = Nothing
  End Sub

  Private _GroupDescription As TBPSBOGroupDescription = Nothing

  Private _Edit As Boolean = False

  ''' <summary>
  ''' The getter never returns Nothing, because it creates an empty description on demand. A setter
  ''' call with Nothing is therefore replaced by a fresh object on the next read.
  ''' </summary>
  Public Property GroupDescription() As TBPSBOGroupDescription Implements ISetDataGuiData.GroupDescription
    Get
      If IsNothing(_GroupDescription) Then
        _GroupDescription = New TBPSBOGroupDescription
      End If
      Return _GroupDescription
    End Get
    Set(Value As TBPSBOGroupDescription)
      _GroupDescription = Value
    End Set
  End Property

  Public Property Edit() As Boolean Implements ISetDataGuiData.Edit
    Get
      Return _Edit
    End Get
    Set(Value As Boolean)
      _Edit = Value
    End Set
  End Property

#Region " Post "
  Private _Post As bp_Runtime.bp_Post

  ''' <summary>
  ''' Created on demand; SendDataAvailable releases and clears it after each post, so every post
  ''' uses a new instance.
  ''' </summary>
  Private ReadOnly Property Post() As bp_Runtime.bp_Post
    Get
      If IsNothing(_Post) Then
        _Post = New bp_Runtime.bp_Post
      End If
      Return _Post
    End Get
  End Property
#End Region

#Region " Callback "
  ''' <summary>
  ''' Hidden from COM; COM clients receive the event through the events interface declared on the
  ''' class.
  ''' </summary>
  <ComVisible(False)>
  Public Delegate Sub DataAvailableDelegate(AAvailable As Integer)

  Public Event DataAvailable As DataAvailableDelegate

  ''' <summary>
  ''' Hier wird das Event gefeuert.
  ''' </summary>
  Friend Sub SendDataAvailable(AAvailable As Integer)
    ' With a handler attached, the value is raised as an event. Otherwise a DATAAVAILABLE event
    ' message is posted to the service-request receiver, and AAvailable is not part of that
    ' message. Exceptions are swallowed, so the caller never sees a failure.
    Try
      ' DataAvailableEvent is VB's implicit delegate field behind the DataAvailable event; it is
      ' Nothing while no handler is attached.
      If Not IsNothing(DataAvailableEvent) Then
        RaiseEvent DataAvailable(AAvailable)
      Else
        Call Post.PostSend(enumPOST_SenderType.POST_NONE,
                           "SBOCLIENTLIBRARY",
                           0,
                           enumPOST_ReceiverType.POST_SBOSERVICE_REQUEST,
                           "SBOCLIENT",
                           0,
                           enumPOST_MessageType.MSG_EVENT,
                           0,
                           False,
                           Nothing,
                           "",
                           "DATAAVAILABLE",
                           enumCLIP_StorageArea.CLIPBOARD,
                           False,
                           False)
        ' Releases the COM reference, if it is one, and clears the field so the Post property
        ' builds a new one next time.
        If Marshal.IsComObject(_Post) Then Marshal.ReleaseComObject(_Post)
        _Post = Nothing
      End If


    Catch ex As Exception

    End Try
  End Sub
#End Region

End Class
#End Region

#Region " TBPSBOGroupDescription "
<ClassInterface(ClassInterfaceType.None)>
<ComDefaultInterface(GetType(IBPSBOGroupDescription))>
<Guid("33A94A9E-E74F-3C57-B556-EB5608C00345")>
Public Class TBPSBOGroupDescription
  Implements IBPSBOGroupDescription

  ''' <summary>
  ''' Maps each known service property subtype to its wrapper, testing in the order shown so the
  ''' first match wins. Any other subtype yields Nothing, and the loops below add the result as
  ''' returned.
  ''' </summary>
  Friend Function ToBPSBOProperty(AItem As SBOProperty) As TBPSBOProperty
    Dim ObjType As Type = AItem.GetType
    If TypeOf AItem Is SBODomainProperty Then
      Return New TBPSBODomainProperty(CType(AItem, SBODomainProperty))
    ElseIf TypeOf AItem Is SBONumericProperty Then
      Return New TBPSBONumericProperty(CType(AItem, SBONumericProperty))
    ElseIf TypeOf AItem Is SBOComplementProperty Then
      Return New TBPSBOComplementProperty(CType(AItem, SBOComplementProperty))
    End If
    'Weitere Property - Talspezifika folgen hier
    Return Nothing
  End Function

  ''' <summary>
  ''' Builds the service form of this description, converting each wrapped property through its own
  ''' ToSBOProperty.
  ''' </summary>
  Friend Function ToSBOGroupDescription() As SBOGroupDescription
    Dim Obj As New SBOGroupDescription
    Obj.Id = ID
    Obj.ExternalId = ExternalId
    ' Sizes the array to the list: 3 properties give ReDim(2), that is indices 0 to 2; an empty
    ' list gives ReDim(-1), a zero-length array.
    ReDim Obj.Properties(_PropertyList.Count - 1)
    For I As Integer = 0 To _PropertyList.Count - 1
      Obj.Properties(I) = _PropertyList(I).ToSBOProperty()
    Next
    Return Obj
  End Function

  ''' <summary>
  ''' Replaces ID, ExternalId and the whole property list, so no earlier properties survive.
  ''' </summary>
  Friend Sub AssignFromSBOGroupDescription(AData As SBOGroupDescription)
    ID = AData.Id
    ExternalId = AData.ExternalId
    _PropertyList.Clear()
    For Each Item As SBOProperty In AData.Properties
      Dim NewItem As TBPSBOProperty = ToBPSBOProperty(Item)
      _PropertyList.Add(NewItem)
    Next
  End Sub


#Region " Constructors "
  Public Sub New()
  End Sub

  ''' <summary>
  ''' Fills the description from a service group in the same way AssignFromSBOGroupDescription does.
  ''' </summary>
  Friend Sub New(AData As SBOGroup)
    ID = AData.Id
    ExternalId = AData.ExternalId
    _PropertyList.Clear()
    For Each Item As SBOProperty In AData.Properties
      Dim NewItem As TBPSBOProperty = ToBPSBOProperty(Item)
      _PropertyList.Add(NewItem)
    Next
  End Sub
#End Region

#Region " ID "
  Private _ID As Integer

  Public Property ID() As Integer
    Get
      Return _ID
    End Get
    Set(value As Integer)
      _ID = value
    End Set
  End Property
#End Region

#Region " ExternalID "
  Private _ExternalID As String

  Public Property ExternalId() As String
    Get
      Return _ExternalID
    End Get
    Set(value As String)
      _ExternalID = value
    End Set
  End Property
#End Region

#Region " Property-Liste "
  ''' <summary>
  ''' Stores concrete wrappers because conversion back to the service form needs ToSBOProperty,
  ''' which the interface lacks.
  ''' </summary>
  Private _PropertyList As New List(Of TBPSBOProperty)

  ''' <summary>
  ''' The getter returns a new array, so editing it leaves the list unchanged. The setter clears
  ''' first and then casts each element, so an element that is not a TBPSBOProperty throws
  ''' InvalidCastException partway through.
  ''' </summary>
  Public Property Properties() As IBPSBOProperty()
    Get
      Return _PropertyList.ToArray()
    End Get
    Set(value As IBPSBOProperty())
      _PropertyList.Clear()
      For Index As Integer = 0 To value.Count - 1
        _PropertyList.Add(CType(value(Index), TBPSBOProperty))
      Next Index
    End Set
  End Property

  Public Sub ClearProperties() Implements IBPSBOGroupDescription.ClearProperties
    _PropertyList.Clear()
  End Sub

  ''' <summary>
  ''' Returns the new count, i.e. the one-based position: the first item added to an empty list
  ''' returns 1 and sits at PropertyItem(0).
  ''' </summary>
  Public Function AddPropertyItem(AItem As IBPSBOProperty) As Integer Implements IBPSBOGroupDescription.AddPropertyItem
    _PropertyList.Add(CType(AItem, TBPSBOProperty))
    Return _PropertyList.Count
  End Function

  ''' <summary>
  ''' Zero-based index; an index outside 0 to PropertyCount - 1 makes the list throw
  ''' ArgumentOutOfRangeException.
  ''' </summary>
  Public Function PropertyItem(Index As Integer) As IBPSBOProperty Implements IBPSBOGroupDescription.PropertyItem
    Return _PropertyList(Index)
  End Function

  Public Function PropertyCount() As Integer Implements IBPSBOGroupDescription.PropertyCount
    Return _PropertyList.Count
  End Function

  Friend ReadOnly Property PropertyList As List(Of TBPSBOProperty)
    Get
      Return _PropertyList
    End Get
  End Property

  ''' <summary>
  ''' Returns the property only when exactly one has the ID; both no match and duplicate IDs give
  ''' Nothing. The query runs once for Count and again for the indexed read.
  ''' </summary>
  Public Function GetPropertyItem(AID As Integer) As IBPSBOProperty Implements IBPSBOGroupDescription.GetPropertyItem
    Dim ObjList = From AProperty As TBPSBOProperty
                    In PropertyList
                    Where AProperty.Id = AID
    If ObjList.Count = 1 Then
      Return ObjList(0)
    End If
    Return Nothing
  End Function

#End Region

End Class
#End Region

#Region " TBPSBOProperty "
''' <summary>
''' Base of all property wrappers; each subclass supplies its conversion to the service type.
''' </summary>
<ClassInterface(ClassInterfaceType.None)>
<ComDefaultInterface(GetType(IBPSBOProperty))>
<Guid("1CB6253E-ACFD-3851-8651-FBD67ACE9490")>
Public MustInherit Class TBPSBOProperty
  Implements IBPSBOProperty

  Friend MustOverride Function ToSBOProperty() As SBOProperty

  ''' <summary>
  ''' Friend constructor, so only this assembly can create or derive wrappers.
  ''' </summary>
  Friend Sub New()
  End Sub

#Region " ID "
  Private _ID As Integer

  Public Property Id() As Integer
    Get
      Return _ID
    End Get
    Set(value As Integer)
      _ID = value
    End Set
  End Property
#End Region

#Region " IDX "
  Private _Idx As Integer

  Public Property Idx() As Integer
    Get
      Return _Idx
    End Get
    Set(Value As Integer)
      _Idx = Value
    End Set
  End Property

  ''' <summary>
  ''' Example: Id 5 and Idx 2 give "ID: 5; IDX: 2".
  ''' </summary>
  Public Overrides Function ToString() As String Implements IBPSBOProperty.ToString
    Return String.Format("ID: {0}; IDX: {1}", Id, Idx)
  End Function

#End Region

End Class
#End Region

#Region " TGetDataData "
''' <summary>
''' Result of GetData, built from a service result inside the assembly or created empty by COM
''' callers.
''' </summary>
<ComClass(TGetDataData.ClassId, TGetDataData.InterfaceId, TGetDataData.EventsId)>
Public Class TGetDataData

#Region " COM-GUIDs "
  Public Const ClassId As String = "b3b8226a-2cf5-4172-a882-4e4c373aaf85"
  Public Const InterfaceId As String = "bda477ed-0eb1-4c8c-a2ed-e0cb5d43f74e"
  Public Const EventsId As String = "e14d833a-a16b-4c03-aaac-dfafb671bb24"
#End Region

  ''' <summary>
  ''' Copies the catalog fields into the backing fields of the auto-properties and wraps each
  ''' service group as a TBPSBOGroup, keeping the service order.
  ''' </summary>
  Friend Sub New(AData As SBOGetDataResult)
    _CatalogName = AData.CatalogName
    _CatalogVersionYear = AData.CatalogVersionYear
    _CatalogVersionMonth = AData.CatalogVersionMonth
    For Each Group As SBOGroup In AData.Groups
      Dim GroupDescRequest As TBPSBOGroup = New TBPSBOGroup(Group)
      AddGroupItem(GroupDescRequest)
    Next
  End Sub

  Public Sub New()
  End Sub

  Public Property CatalogName As String

  Public Property CatalogVersionYear As Integer

  Public Property CatalogVersionMonth As Integer

#Region " Groups "
  Private _Groups As New List(Of TBPSBOGroup)

  ''' <summary>
  ''' Returns a copy of the list as an array; the list is created at declaration, and the check
  ''' recreates it if it is ever Nothing.
  ''' </summary>
  Public ReadOnly Property Groups() As IBPSBOGroup()
    Get
      If IsNothing(_Groups) Then
        _Groups = New List(Of TBPSBOGroup)
      End If
      Return _Groups.ToArray
    End Get
  End Property

  Public Sub ClearGroups()
    _Groups.Clear()
  End Sub

  ''' <summary>
  ''' The cast requires a TBPSBOGroup; another IBPSBOGroup implementation throws
  ''' InvalidCastException. Returns the new count.
  ''' </summary>
  Public Function AddGroupItem(AItem As IBPSBOGroup) As Integer
    _Groups.Add(CType(AItem, TBPSBOGroup))
    Return _Groups.Count
  End Function

  Public ReadOnly Property GroupItem(Index As Integer) As IBPSBOGroup
    Get
      Return _Groups.Item(Index)
    End Get
  End Property

  Public ReadOnly Property GroupsCount As Integer
    Get
      Return _Groups.Count
    End Get
  End Property
#End Region


End Class
#End Region

#Region " TBatchComputeInput "

'''<summary>Dient zur Übergabe von Eingabedaten an den SBO-Service</summary>
<ComClass(TBatchComputeInputData.ClassId, TBatchComputeInputData.InterfaceId, TBatchComputeInputData.EventsId)>
Public Class TBatchComputeInputData

#Region " COM-GUIDs "
  Public Const ClassId As String = "1c9629eb-f867-44b9-bf45-95c969feaf4a"
  Public Const InterfaceId As String = "badb2455-a812-4f5a-b979-9f92ebc3529b"
  Public Const EventsId As String = "46f209b5-d013-4ccb-9d86-f199da7eb1bb"
#End Region

  Private _WithCompletion As Boolean


  Public Sub New()
  End Sub

  Public Property WithCompletion() As Boolean
    Get
      Return _WithCompletion
    End Get
    Set(Value As Boolean)
      _WithCompletion = Value
    End Set
  End Property

#Region " GroupDescriptions Get/Set "
  ''' <summary>
  ''' Holds concrete descriptions so GroupDescriptionsToSBOGroupDescriptions can call
  ''' ToSBOGroupDescription on each one.
  ''' </summary>
  Private _GroupDescriptions As New List(Of TBPSBOGroupDescription)

  Friend Function GroupDescriptionsToSBOGroupDescriptions() As SBOGroupDescription()
    ' Sized to the list; with no descriptions, 0 To -1 gives a zero-length array.
    Dim Result(0 To _GroupDescriptions.Count - 1) As SBOGroupDescription
    ' Starts at -1 and is incremented before each store, so the first item lands at index 0.
    Dim I As Integer = -1
    For Each Item As TBPSBOGroupDescription In _GroupDescriptions
      I += 1
      Result(I) = Item.ToSBOGroupDescription()
    Next
    Return Result
  End Function

  Public ReadOnly Property GroupDescriptions() As IBPSBOGroupDescription()
    Get
      Return _GroupDescriptions.ToArray
    End Get
  End Property

  Public Sub ClearGroupDescriptions()
    _GroupDescriptions.Clear()
  End Sub

  Public Function AddGroupDescriptionItem(AItem As IBPSBOGroupDescription) As Integer
    _GroupDescriptions.Add(CType(AItem, TBPSBOGroupDescription))
    ' Counts through the array the property builds, which equals the list count including the item
    ' just added.
    Return GroupDescriptions.Count
  End Function

  Public ReadOnly Property GroupDescriptionItem(Index As Integer) As IBPSBOGroupDescription
    Get
      Return _GroupDescriptions.Item(Index)
    End Get
  End Property

  Public ReadOnly Property GroupDescriptionsCount As Integer
    Get
      Return _GroupDescriptions.Count
    End Get
  End Property
#End Region


End Class
#End Region

#Region " TBatchComputeOutput "
<ComClass(TBatchComputeOutputData.ClassId, TBatchComputeOutputData.InterfaceId, TBatchComputeOutputData.EventsId)>
Public Class TBatchComputeOutputData

#Region " COM-GUIDs "
  Public Const ClassId As String = "9170bc48-0e3e-42fd-9e40-c6ed94e3e0fb"
  Public Const InterfaceId As String = "62bef698-02b5-4147-92f9-e7826bb264d2"
  Public Const EventsId As String = "0414506b-3fdd-4da1-ac9f-ab57fddeebf7"
#End Region

#Region " Constructoren"

  Public Sub New()
  End Sub

  ''' <summary>
  ''' Wraps only the Group member of each service group result, in service order, and copies the
  ''' catalog fields.
  ''' </summary>
  Friend Sub New(AData As SBOBatchComputeResult)
    _CatalogName = AData.CatalogName
    _CatalogVersionYear = AData.CatalogVersionYear
    _CatalogVersionMonth = AData.CatalogVersionMonth
    For Each Group As SBOGroupResult In AData.Groups
      Dim GroupDescRequest As TBPSBOGroup = New TBPSBOGroup(Group.Group)
      AddGroupItem(GroupDescRequest)
    Next
  End Sub

#End Region

  Public Property CatalogName As String

  Public Property CatalogVersionYear As Integer

  Public Property CatalogVersionMonth As Integer

#Region " Groups "
  Private _Groups As New List(Of TBPSBOGroup)

  ''' <summary>
  ''' Same copy-on-read behaviour as TGetDataData.Groups.
  ''' </summary>
  Public ReadOnly Property Groups() As IBPSBOGroup()
    Get
      If IsNothing(_Groups) Then
        _Groups = New List(Of TBPSBOGroup)
      End If
      Return _Groups.ToArray
    End Get
  End Property

  Public Sub ClearGroups()
    _Groups.Clear()
  End Sub

  ''' <summary>
  ''' Casts to TBPSBOGroup, throwing for other implementations, and returns the count after the add.
  ''' </summary>
  Public Function AddGroupItem(AItem As IBPSBOGroup) As Integer
    _Groups.Add(CType(AItem, TBPSBOGroup))
    Return _Groups.Count
  End Function

  Public ReadOnly Property GroupItem(Index As Integer) As IBPSBOGroup
    Get
      Return _Groups.Item(Index)
    End Get
  End Property

  Public ReadOnly Property GroupsCount As Integer
    Get
      Return _Groups.Count
    End Get
  End Property
#End Region

End Class
#End Region
