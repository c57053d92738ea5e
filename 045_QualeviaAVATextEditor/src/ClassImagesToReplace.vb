' Pairs an image in the text with its replacement and the text position where it sits, so the swap
' can be done later.
Imports TXTextControl

Public Class ClassImagesToReplace
    Public Property OldImage As TXTextControl.Image
    Public Property NewImage As TXTextControl.Image
    Public Property TextPosition As Integer
    Public Sub New(ByRef ImageOld As TXTextControl.Image, ByRef ImageNew As TXTextControl.Image, PositionText As Integer)
        OldImage = ImageOld
        NewImage = ImageNew
        TextPosition = PositionText
    End Sub
End Class
