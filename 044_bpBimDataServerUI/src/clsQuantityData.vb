Imports System.Xml.Serialization

''' <summary>
''' The quantities that the user picked for a position: one statement per topology element.
''' </summary>
<Serializable(), XmlRoot("QuantityData")> Public Class clsQuantityData

    Public Sub New()
    End Sub

    Public Sub New(ByVal AQuantityStatements() As clsQuantityStatement)
        QuantityStatements = AQuantityStatements
    End Sub

    <XmlElement("QuantityStatement")> Public Property QuantityStatements As clsQuantityStatement()
End Class
