Imports System.Xml.Serialization

''' <summary>
''' An amount of money of a topology's costs.
''' </summary>
<Serializable()> Public Class clsCurrency

    Public Sub New()
    End Sub

    Public Sub New(ByVal AValue As Decimal)
        Value = AValue
    End Sub

    <XmlText()> Public Property Value As Decimal
End Class

''' <summary>
''' The id of a CAD entity.
''' </summary>
<Serializable()> Public Class clsIdCad

    Public Sub New()
    End Sub

    Public Sub New(ByVal Data As bp_BimDataServer.SrvIdCad)
        IdEntity = Data.IdEntity
    End Sub

    <XmlAttribute()> Public Property IdEntity As Integer
End Class

''' <summary>
''' The text of a topology or variable; IdBezug names what it belongs to.
''' </summary>
<Serializable()> Public Class clsTexte

    Public Sub New()
    End Sub

    Public Sub New(ByVal Data As bp_BimDataServer.SrvTexte)
        IdBezug = Data.IdBezug
        Text = Data.Text
    End Sub

    <XmlIgnore()> Public Property IdBezug As Integer
    Public Property Text As String
End Class

''' <summary>
''' One topology element (a locality of the model): its id, its code and its CAD entity.
''' </summary>
<Serializable()> Public Class clsTopology

    Public Sub New()
    End Sub

    Public Sub New(ByVal Data As bp_BimDataServer.SrvTopology)
        ID = Data.ID
        Code = Data.Code
        IdCad = New clsIdCad(Data.IdCad)
    End Sub

    <XmlAttribute()> Public Property ID As Integer
    Public Property Code As String
    Public Property IdCad As clsIdCad
End Class
