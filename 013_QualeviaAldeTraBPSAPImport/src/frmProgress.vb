''' <summary>
''' Declares the progress form with an empty body: no fields, handlers or methods of its own.
''' </summary>
Public Class frmProgress

End Class
