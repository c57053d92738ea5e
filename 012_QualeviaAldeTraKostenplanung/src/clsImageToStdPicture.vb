''' <summary>
''' Turns a .NET image into the OLE picture that ActiveX controls take, through AxHost's shared
''' conversion, which only a class derived from AxHost may call.
''' </summary>
Friend Class clsImageToStdPicture
    Inherits System.Windows.Forms.AxHost

    Private Sub New()
        MyBase.New("")
    End Sub

    Public Shared Function ImageToStdPicture(ByVal parImage As System.Drawing.Image) As stdole.StdPicture
        Return CType(GetIPictureDispFromPicture(parImage), stdole.StdPicture)
    End Function
End Class
