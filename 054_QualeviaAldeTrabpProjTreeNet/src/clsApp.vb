' Exposes application facts to COM callers: the assembly name, the folder it runs from, and a
' PrevInstance flag.
Imports System.IO
Imports System.Security.Cryptography
Imports _bp.FunktionenNet

''' <summary>
''' ComClass takes its class, interface and events identities from the three GUID constants below.
''' </summary>
<ComClass(clsApp.ClassId, clsApp.InterfaceId, clsApp.EventsId)> _
Public Class clsApp
    Public Const ClassId As String = "e0756e03-e61d-418f-93b8-8ad90e9e6542"
    Public Const InterfaceId As String = "a74b7dec-551b-455e-b8cf-174c7cb171a6"
    Public Const EventsId As String = "d62bcb7d-9c0b-42c5-a3ad-4554b316ce8d"


    Public ReadOnly Property PrevInstance() As Boolean
        Get
            ' Returns True on every call; no running instances are checked here.
            Return True
        End Get
    End Property

    Public ReadOnly Property EXEName() As String
        Get
            Return My.Application.Info.AssemblyName
        End Get
    End Property

    Public ReadOnly Property Path() As String
        Get
            Return My.Application.Info.DirectoryPath
        End Get
    End Property



End Class
