' Factories that turn service-side objects into library objects by testing their runtime type.
' Each class sets ClassInterface None and a default interface, so COM clients see only the
' declared interfaces. Input of any other type gives Nothing. TypeOf on Nothing is False, so
' Nothing passed in also gives Nothing, and callers must check for it.
Imports System.Runtime.InteropServices
<ComDefaultInterface(GetType(IBPSTLBTextPartItem))>
<ClassInterface(ClassInterfaceType.None)>
Public MustInherit Class TBPSTLBTextPartItem
    Implements IBPSTLBTextPartItem

    ''' <summary>
    ''' A break carries no data, so no values are copied; a span copies its text.
    ''' </summary>
    Public Shared Function Create(AData As Object) As IBPSTLBTextPartItem
        If (TypeOf (AData) Is BIMServiceDienst.STLBBreak) Then
            Return New TBPSTLBBreak
        ElseIf (TypeOf (AData) Is BIMServiceDienst.STLBSpan) Then
            Return New TBPSTLBSpan(AData)
        Else
            Return Nothing
        End If
    End Function
End Class

<ComDefaultInterface(GetType(IBPSTLBProperty))>
<ClassInterface(ClassInterfaceType.None)>
Public MustInherit Class TBPSTLBProperty
    Implements IBPSTLBProperty
    ''' <summary>
    ''' Id and Idx are stored here, and derived classes forward to this storage.
    ''' </summary>
    Public Property Id As Integer Implements IBPSTLBProperty.Id
    Public Property Idx As Integer Implements IBPSTLBProperty.Idx

    ''' <summary>
    ''' The type tests run in order and return at the first match, so each service type maps to
    ''' exactly one property class.
    ''' </summary>
    Public Shared Function Create(AData As Object) As IBPSTLBProperty
        If (TypeOf (AData) Is BIMServiceDienst.STLBDomainProperty) Then
            Return New TBPSTLBDomainProperty(AData)
        ElseIf (TypeOf (AData) Is BIMServiceDienst.STLBNumericProperty) Then
            Return New TBPSTLBNumericProperty(AData)
        ElseIf (TypeOf (AData) Is BIMServiceDienst.STLBComplementProperty) Then
            Return New TBPSTLBComplementProperty(AData)
        Else
            Return Nothing
        End If
    End Function
End Class

<ComDefaultInterface(GetType(IBPSTLBSpan))>
<ClassInterface(ClassInterfaceType.None)>
Public Class TBPSTLBSpan
    Inherits TBPSTLBTextPartItem
    Implements IBPSTLBSpan
    Public Property Text As String Implements IBPSTLBSpan.Text

    ''' <summary>
    ''' Leaves Text as Nothing until it is set.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Passing Nothing here throws on the access to AData.Text.
    ''' </summary>
    Public Sub New(AData As BIMServiceDienst.STLBSpan)
        Text = AData.Text
    End Sub
End Class
