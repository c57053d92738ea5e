''' <summary>
''' Declares the root COM dual interface for text parts, whose single member GetPropertyItem returns
''' an IBPSBOProperty.
''' </summary>
<System.Runtime.InteropServices.Guid("AC57ECBB-57C7-4BD2-ACB5-9335DFDDD799")>
<System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)>
Public Interface IBPSBOTextPartBase
    Function GetPropertyItem() As IBPSBOProperty
End Interface
