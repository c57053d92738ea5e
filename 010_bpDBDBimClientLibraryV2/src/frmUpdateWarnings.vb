''' <summary>
''' Declares frmUpdateWarnings with an empty body, adding no members or behavior.
''' </summary>
Public Class frmUpdateWarnings
End Class
