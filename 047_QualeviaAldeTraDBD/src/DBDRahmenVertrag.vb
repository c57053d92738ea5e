Imports System.Xml

''' <summary>
''' A framework contract (Rahmenvertrag) as the catalogue hands it back: number, name, the
''' catalogue's own string of the contract, and its Leistungsbereiche (LB number and caption).
''' </summary>
Public Class DBDRahmenVertrag

    Friend mvarRahmenLVNr As String = ""
    Friend mvarRahmenLVName As String = ""
    Friend mvarRahmenLVDBDStr As String = ""
    Private ReadOnly mvarLBs As New Collection

    Public ReadOnly Property RahmenLVNr As String
        Get
            Return mvarRahmenLVNr
        End Get
    End Property

    Public ReadOnly Property RahmenLVName As String
        Get
            Return mvarRahmenLVName
        End Get
    End Property

    Public ReadOnly Property RahmenLVDBDStr As String
        Get
            Return mvarRahmenLVDBDStr
        End Get
    End Property

    ''' <summary>
    ''' One "Number|Caption" entry per Leistungsbereich, 1-based.
    ''' </summary>
    Public ReadOnly Property LBs As Collection
        Get
            Return mvarLBs
        End Get
    End Property

    ''' <summary>
    ''' Reads the LB elements of a RahmenLV_GetLBs response.
    ''' </summary>
    Friend Sub FillLBs(ByVal parGetLBsXML As String)
        Dim locDoc As New XmlDocument
        mvarLBs.Clear()
        locDoc.LoadXml(parGetLBsXML)
        For Each locLB As XmlElement In locDoc.GetElementsByTagName("LB", locDoc.DocumentElement.NamespaceURI)
            mvarLBs.Add(locLB.GetAttribute("Number") & "|" & locLB.GetAttribute("Caption"))
        Next
    End Sub

End Class
