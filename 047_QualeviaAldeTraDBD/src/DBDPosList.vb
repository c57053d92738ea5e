Imports System.Xml

''' <summary>
''' The position list of a framework contract as the catalogue gives it out in GAEB DA XML: the
''' document itself and the catalogue number (StLNo) of each item in order.
''' </summary>
Public Class DBDPosList

    Private mvarGAEBXml As String = ""
    Private ReadOnly mvarSTLNr As New List(Of String)

    Public ReadOnly Property GAEBXml As String
        Get
            Return mvarGAEBXml
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return mvarSTLNr.Count
        End Get
    End Property

    ''' <summary>
    ''' The catalogue numbers joined by ";", the form RahmenLVPositionEdit takes them in.
    ''' </summary>
    Public ReadOnly Property STLNR As String
        Get
            Return String.Join(";", mvarSTLNr)
        End Get
    End Property

    Friend Sub FillPositions(ByVal parGAEBXml As String)
        mvarGAEBXml = parGAEBXml
        mvarSTLNr.Clear()
        If parGAEBXml = "" Then Return
        Dim locDoc As New XmlDocument
        locDoc.LoadXml(parGAEBXml)
        Dim locNs As String = locDoc.DocumentElement.NamespaceURI
        For Each locItem As XmlElement In locDoc.GetElementsByTagName("Item", locNs)
            mvarSTLNr.Add(dbduiFunctions.checkNothing(locItem.GetElementsByTagName("StLNo", locNs).Item(0), True))
        Next
    End Sub

End Class
