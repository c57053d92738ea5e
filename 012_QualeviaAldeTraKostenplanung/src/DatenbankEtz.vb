' Exposes application information through a COM-visible class and defines a plain holder for error
' details. clsApp reads its values from My.Application.Info on each access, and clsErrorData only
' stores whatever callers assign.
Imports BPCore


''' <summary>
''' The ComClass attribute registers the class with COM using fixed class, interface and events
''' GUIDs; the three constants below repeat those same GUIDs, so any change must be made in both
''' places.
''' </summary>
<Microsoft.VisualBasic.ComClass("e0756e03-e61d-418f-93b8-8ad90e9e6542", "a74b7dec-551b-455e-b8cf-174c7cb171a6", "d62bcb7d-9c0b-42c5-a3ad-4554b316ce8d")> Public Class clsApp
    Public Const ClassId As String = "e0756e03-e61d-418f-93b8-8ad90e9e6542"
    Public Const InterfaceId As String = "a74b7dec-551b-455e-b8cf-174c7cb171a6"
    Public Const EventsId As String = "d62bcb7d-9c0b-42c5-a3ad-4554b316ce8d"

    Public ReadOnly Property PrevInstance() As Boolean
        Get
            ' Returns True unconditionally; nothing here checks for other running instances.
            PrevInstance = True
        End Get
    End Property

    Public ReadOnly Property EXEName() As String
        Get
            ' Name of the running assembly, read fresh on every call.
            EXEName = My.Application.Info.AssemblyName
        End Get
    End Property
    Public ReadOnly Property Path() As String
        Get
            ' Folder of the running assembly, read fresh on every call.
            Path = My.Application.Info.DirectoryPath
        End Get
    End Property
End Class

''' <summary>
''' Pure data carrier for one error: a flag, a number, a description, a module, a procedure and a
''' header, with no validation or logic.
''' </summary>
Public Class clsErrorData
    Private mvarbNoMsg As Boolean
    Private mvarlNumber As Long
    Private mvarsDesc As String
    Private mvarsModul As String
    Private mvarsProcedure As String
    Private mvarsHeader As String

    Public Property bNoMsg() As Boolean
        Get
            bNoMsg = mvarbNoMsg
        End Get
        Set(ByVal Value As Boolean)
            mvarbNoMsg = Value
        End Set
    End Property

    Public Property lNumber() As Long
        Get
            lNumber = mvarlNumber
        End Get
        Set(ByVal Value As Long)
            mvarlNumber = Value
        End Set
    End Property

    Public Property sDesc() As String
        Get
            sDesc = mvarsDesc
        End Get
        Set(ByVal Value As String)
            mvarsDesc = Value
        End Set
    End Property

    Public Property sModul() As String
        Get
            sModul = mvarsModul
        End Get
        Set(ByVal Value As String)
            mvarsModul = Value
        End Set
    End Property

    Public Property sProcedure() As String
        Get
            sProcedure = mvarsProcedure
        End Get
        Set(ByVal Value As String)
            mvarsProcedure = Value
        End Set
    End Property

    Public Property sHeader() As String
        Get
            sHeader = mvarsHeader
        End Get
        Set(ByVal Value As String)
            mvarsHeader = Value
        End Set
    End Property
End Class
