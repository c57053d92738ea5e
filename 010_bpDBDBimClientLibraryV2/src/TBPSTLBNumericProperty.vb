' A numeric STLB property copied from the service object. Id and Idx redeclare the interface
' members but read and write the base storage, so they share one value whichever interface is
' used. The data constructor copies all three fields, and the empty constructor leaves them at
' their defaults.
Imports System.Runtime.InteropServices
<ComDefaultInterface(GetType(IBPSTLBNumericProperty))>
<ClassInterface(ClassInterfaceType.None)>
Public Class TBPSTLBNumericProperty
    Inherits TBPSTLBProperty
    Implements IBPSTLBNumericProperty

    ''' <summary>
    ''' Forwards to MyBase instead of adding a new field, so the Id seen through the base class and
    ''' the Id seen through this class stay the same value.
    ''' </summary>
    Public Overloads Property Id As Integer Implements IBPSTLBProperty.Id
        Get
            Return MyBase.Id
        End Get
        Set(value As Integer)
            MyBase.Id = value
        End Set
    End Property

    Public Overloads Property Idx As Integer Implements IBPSTLBProperty.Idx
        Get
            Return MyBase.Idx
        End Get
        Set(value As Integer)
            MyBase.Idx = value
        End Set
    End Property

    Public Overloads Property NumericValue As Decimal Implements IBPSTLBNumericProperty.NumericValue

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The assignments go through the forwarding properties into base storage; passing Nothing
    ''' throws on the first access to AData.
    ''' </summary>
    Public Sub New(AData As BIMServiceDienst.STLBNumericProperty)
        Id = AData.Id
        Idx = AData.Idx
        NumericValue = AData.NumericValue
    End Sub
End Class
