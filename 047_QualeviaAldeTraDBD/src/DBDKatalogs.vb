Imports System.Xml

''' <summary>
''' The installed DBD catalogues of one kind, read from the catalogue library's product list.
''' Items is 1-based, like a VB Collection.
''' </summary>
Public Class DBDKatalogs

    Public ReadOnly Property Items As New Collection

    ''' <summary>
    ''' Lists the products of the kind (for example "BauZ"). Without the library, or when it
    ''' reports an error, the list stays empty.
    ''' </summary>
    Public Sub Fill(ByVal parKatTyp As String)
        Dim locProductList As String = ""
        Items.Clear()
        Try
            If dbduiFunctions.GetProductList(locProductList, parKatTyp) <> 0 Then Return
        Catch ex As DllNotFoundException
            Return
        End Try

        Dim locDoc As New XmlDocument
        locDoc.LoadXml(locProductList)
        For Each locProduct As XmlElement In locDoc.SelectNodes("/ProductList/Product")
            Dim locKatalog As New DBDKatalog
            locKatalog.KatGUID = locProduct.GetAttribute("GUID")
            locKatalog.KatName = locProduct.GetAttribute("Caption")
            locKatalog.KatTyp = locProduct.GetAttribute("Type")
            locKatalog.VersionMonth = Val(locProduct.GetAttribute("VersM"))
            locKatalog.VersionYear = Val(locProduct.GetAttribute("VersY"))
            locKatalog.KatIconPath = locProduct.GetAttribute("Icon")
            Items.Add(locKatalog)
        Next
    End Sub

    ''' <summary>
    ''' The catalogue of the kind with the newest version (year, then month), or Nothing.
    ''' </summary>
    Public Function GetLatestKatalog(ByVal parKatTyp As String) As DBDKatalog
        Dim locLatest As DBDKatalog = Nothing
        For Each locKatalog As DBDKatalog In Items
            If locKatalog.KatTyp = parKatTyp AndAlso (locLatest Is Nothing OrElse
                locKatalog.VersionYear * 100 + locKatalog.VersionMonth > locLatest.VersionYear * 100 + locLatest.VersionMonth) Then
                locLatest = locKatalog
            End If
        Next
        Return locLatest
    End Function

End Class
