''' <summary>
''' One taxonomy of a DBD-BIM element or position: its type name (BaseQuantities, WorkCategory,
''' DIN276, DIN276-2018 ...) and value.
''' </summary>
<ComClass()> Public Class DBDBIMTaxonomie

    Public Property Name As String = ""
    Public Property Value As String = ""

End Class
