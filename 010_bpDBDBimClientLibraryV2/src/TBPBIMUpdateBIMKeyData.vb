' Carries the flags, the new key and the warnings of one BIM key update between the caller and the
' update code. The warning list is created on first access. COM clients read a copy through
' Warnings, while code in this assembly or in subclasses appends through ListofWarnings.
Imports System.Runtime.InteropServices

<ComClass(TBPBIMUpdateBIMKeyData.ClassId, TBPBIMUpdateBIMKeyData.InterfaceId, TBPBIMUpdateBIMKeyData.EventsId)>
Public Class TBPBIMUpdateBIMKeyData

    Public Const ClassId As String = "dddb97dc-a27c-481d-af79-56922451d9ca"
    Public Const InterfaceId As String = "3abd38e7-d0a1-4b77-a815-ecdb9153cfd5"
    Public Const EventsId As String = "8de0a832-2a8e-4363-8bd1-1ce977f4f166"

    Private _ForceUpdate As Boolean = False
    Private _DoAsk As Boolean = False
    Private _UpdatedBIMKey As String = String.Empty
    Private _Warnings As List(Of String) = Nothing
    Private _Break As Boolean = False
    Private _BIMKeyUpdated As Boolean = False

    Public Property UpdatedBIMKey As String
        Get
            Return _UpdatedBIMKey
        End Get
        Set(value As String)
            _UpdatedBIMKey = value
        End Set
    End Property

    Public Property BIMKeyUpdated As Boolean
        Get
            Return _BIMKeyUpdated
        End Get
        Set(value As Boolean)
            _BIMKeyUpdated = value
        End Set
    End Property

    Public Property DoAsk As Boolean
        Get
            Return _DoAsk
        End Get
        Set(value As Boolean)
            _DoAsk = value
        End Set
    End Property

    Public Property Break As Boolean
        Get
            Return _Break
        End Get
        Set(value As Boolean)
            _Break = value
        End Set
    End Property

    ''' <summary>
    ''' Returns a snapshot array; changing it does not affect the internal list.
    ''' </summary>
    Public ReadOnly Property Warnings As String()
        Get
            If _Warnings Is Nothing Then _Warnings = New List(Of String)
            Return _Warnings.ToArray
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list itself so that warnings added here appear in later reads of Warnings.
    ''' </summary>
    Protected Friend ReadOnly Property ListofWarnings As List(Of String)
        Get
            If _Warnings Is Nothing Then _Warnings = New List(Of String)
            Return _Warnings
        End Get
    End Property

End Class
