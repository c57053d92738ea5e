Namespace BIMServiceDienst
    ''' <summary>
    ''' XmlSerializer writes these members as their names, bidder or planner, under this XML
    ''' namespace, not as integers.
    ''' </summary>
    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://fdata.de/BIMService/V1")>
    Public Enum STLBComplementPropertyType As Integer
        ''' <summary>
        ''' Value 0 makes bidder the default for an unset field of this type.
        ''' </summary>
        bidder = 0
        planner = 1
    End Enum
End Namespace
