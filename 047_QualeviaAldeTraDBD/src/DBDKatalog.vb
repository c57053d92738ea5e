''' <summary>
''' One installed DBD catalogue (product) as the catalogue library lists it: its GUID, caption,
''' version and the path of its symbol. The combo box of frmKatalogWahl shows ToString.
''' </summary>
Public Class DBDKatalog

    Public Property KatGUID As String = ""
    Public Property KatName As String = ""
    Public Property KatTyp As String = ""
    Public Property VersionMonth As Integer
    Public Property VersionYear As Integer
    Public Property KatIconPath As String = ""

    Public Overrides Function ToString() As String
        Return KatName
    End Function

End Class
