Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' What the host stores for one comparison row in TabEPS.DText, as XML: DInfo, the row's codes
''' separated by "|" (the first one the kind of row: "P" position, "H" hierarchy total, "E" end
''' total, with codes such as "H:&lt;total&gt;", "ZU:&lt;items&gt;", "ST:", "LT" or "NETTO"), and
''' per bidder the quantity offered (BieterMenge). The grid keeps it as the row's UserData.
''' </summary>
<Serializable(), XmlType("DText")>
Public Class clsDText

    Public DInfo As String = ""
    Public Bidders As New List(Of clsBidderItem)

    Public Shared Function DeSerialize(ByVal AData As String) As clsDText
        Dim MReader As StringReader = New StringReader(AData)
        Try
            Dim MSerial As XmlSerializer = New XmlSerializer(GetType(clsDText))
            DeSerialize = CType(MSerial.Deserialize(MReader), clsDText)
        Finally
            MReader.Close()
        End Try
    End Function

End Class
