''' <summary>
''' Acts as an XML container for drag-and-drop payloads. It holds them in an object array whose
''' entries are serialized as "KPLDragAndDrop" elements of type cKPLDragAndDrop. Unknown attributes
''' are kept through AnyAttr. Add appends one entry at a time.
''' </summary>
Public Class clsKPLDragAndDrop

    Private itemsField() As Object

    Private anyAttrField() As System.Xml.XmlAttribute

    ''' <summary>
    ''' On deserialization every "KPLDragAndDrop" element becomes a cKPLDragAndDrop object in this
    ''' array.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("KPLDragAndDrop", GetType(cKPLDragAndDrop), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set(value As Object())
            Me.itemsField = value
        End Set
    End Property

    ''' <summary>
    ''' Collects attributes that no property maps, so they survive a read followed by a write.
    ''' </summary>
    <System.Xml.Serialization.XmlAnyAttributeAttribute()>
    Public Property AnyAttr() As System.Xml.XmlAttribute()
        Get
            Return Me.anyAttrField
        End Get
        Set(value As System.Xml.XmlAttribute())
            Me.anyAttrField = value
        End Set
    End Property

    Public Sub Add(ByVal parKPLDragAndDrop As Object)

        If Me.itemsField Is Nothing Then
            Me.itemsField = System.Array.CreateInstance(GetType(Object), 1)
            Me.itemsField(0) = parKPLDragAndDrop

        Else
            ' After the resize, the new last slot is Nothing, so LastIndexOf finds it. For
            ' example, with 2 items the array grows to 3 and the value lands at index 2.
            System.Array.Resize(Me.itemsField, Me.itemsField.GetLength(0) + 1)
            Me.itemsField.SetValue(parKPLDragAndDrop, System.Array.LastIndexOf(Me.itemsField, Nothing))
        End If

    End Sub

End Class
