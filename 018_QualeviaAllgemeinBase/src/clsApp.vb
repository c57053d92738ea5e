Imports System.Runtime.InteropServices

''' <summary>
''' ComClass exposes the public members below to COM clients under the three fixed GUIDs.
''' </summary>
<ComClass(clsApp.ClassId, clsApp.InterfaceId, clsApp.EventsId)> _
Public Class clsApp

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "e0756e03-e61d-418f-93b8-8ad90e9e6542"
    Public Const InterfaceId As String = "a74b7dec-551b-455e-b8cf-174c7cb171a6"
    Public Const EventsId As String = "d62bcb7d-9c0b-42c5-a3ad-4554b316ce8d"
#End Region
    ''' <summary>
    ''' Always reports True; no check for another running instance is made here.
    ''' </summary>
    Public ReadOnly Property PrevInstance() As Boolean
        Get
            Return True
        End Get
    End Property


    Public ReadOnly Property EXEName() As String
        Get
            ' Assembly name without path or extension.
            Return My.Application.Info.AssemblyName
        End Get
    End Property

    Public ReadOnly Property Path() As String
        Get
            Return My.Application.Info.DirectoryPath
        End Get
    End Property


End Class
