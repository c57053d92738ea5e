Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' The CAD information that a quantity entry stores: whether the quantity comes from the BIM server
''' (P3 = 1), the quantity, the variable or formula it was taken by, its expanded formula and the
''' IFC GUID of the CAD element. It travels as the element fragment of a CADInfo document.
''' </summary>
<Serializable(), XmlRoot("CADInfo")> Public Class clsCADInfo

    Public Property P3 As Integer
    Public Property QTY As Double
    Public Property VARNAME As String
    Public Property VARFORMULA As String
    Public Property VALFORMULA As String
    Public Property CADELEMKEY As String

    ''' <summary>
    ''' Nothing when the text is no CADInfo document.
    ''' </summary>
    Public Shared Function DeSerialize(ByVal AXmlData As String) As clsCADInfo
        Try
            Using lReader As New StringReader(AXmlData)
                Return DirectCast(New XmlSerializer(GetType(clsCADInfo)).Deserialize(lReader), clsCADInfo)
            End Using
        Catch ex As InvalidOperationException
            Return Nothing
        End Try
    End Function

    Public Shared Function Serialize(ByVal AData As clsCADInfo) As String
        Using lWriter As New StringWriter
            Call New XmlSerializer(GetType(clsCADInfo)).Serialize(lWriter, AData)
            Return lWriter.ToString
        End Using
    End Function
End Class
