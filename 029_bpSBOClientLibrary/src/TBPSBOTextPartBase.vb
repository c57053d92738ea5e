' Abstract base for the COM-visible text part wrappers. The shared factory picks a wrapper class
' by the runtime type of a service text part, and the overridable members give defaults that
' subclasses may replace. With no class interface, COM sees only IBPSBOTextPartBase.
Imports System.Runtime.InteropServices

<Guid("B3F6CD51-E0F9-3D90-91CB-7DADAA011156")>
<ComDefaultInterface(GetType(IBPSBOTextPartBase))>
<ClassInterface(ClassInterfaceType.None)>
Public MustInherit Class TBPSBOTextPartBase
    Implements IBPSBOTextPartBase
    ''' <summary>
    ''' Friend list that only this library can reach. It is Nothing until assigned.
    ''' </summary>
    Friend Property Properties As List(Of TBPSBOProperty)

    ''' <summary>
    ''' Tests the subtypes in a fixed order. Both a Nothing input and an unmatched subtype return
    ''' Nothing, so callers must check the result.
    ''' </summary>
    Friend Shared Function ToBPSBOTextPartBase(ByVal AData As SBOServiceDienst.SBOTextPartBase) As TBPSBOTextPartBase
        If TypeOf AData Is SBOServiceDienst.SBOAlphanumericTextPart Then
            Return New TBPSBOAlphanumericTextPart(CType(AData, SBOServiceDienst.SBOAlphanumericTextPart))
        ElseIf TypeOf AData Is SBOServiceDienst.SBOComplementTextPart Then
            Return New TBPSBOComplementTextPart(CType(AData, SBOServiceDienst.SBOComplementTextPart))
        ElseIf TypeOf AData Is SBOServiceDienst.SBONumericTextPart Then
            Return New TBPSBONumericTextPart(CType(AData, SBOServiceDienst.SBONumericTextPart))
        ElseIf TypeOf AData Is SBOServiceDienst.SBOStructureTextPart Then
            Return New TBPSBOStructurTextPart(CType(AData, SBOServiceDienst.SBOStructureTextPart))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' By default returns AText unchanged and ignores AProperty and AIndex.
    ''' </summary>
    Public Overridable Function ExchangeTemplates(ByVal AText As String, ByVal AProperty As TBPSBOProperty, ByVal AIndex As Integer) As String
        Return AText
    End Function

    ''' <summary>
    ''' The default RTF output falls back to ToString.
    ''' </summary>
    Public Overridable Function ToRtf() As String
        Return ToString()
    End Function

    Public Overridable Function GetPropertyItem() As IBPSBOProperty Implements IBPSBOTextPartBase.GetPropertyItem
        Return Nothing
    End Function
End Class
