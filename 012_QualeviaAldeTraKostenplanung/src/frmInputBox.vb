''' <summary>
''' Declares the form class frmInputBox; this body adds no members or behaviour.
''' </summary>
Public Class frmInputBox

End Class
