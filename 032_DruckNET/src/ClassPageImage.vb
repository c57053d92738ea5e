''' <summary>
''' Holds one rendered page: its metafile, the height in millimetres to use from it, and whether it
''' is the last page.
''' </summary>
Public Class ClassPageImage

    Public Property Image As Imaging.Metafile
    Public Property Height As Double
    Public Property IsLastPage As Boolean

    Public Sub New(ByVal PageImage As Imaging.Metafile, _
                   ByVal PageHeight As Double, _
                   ByVal LastPage As Boolean)
        Image = PageImage
        Height = PageHeight
        IsLastPage = LastPage
    End Sub

End Class
