Option Explicit On
Option Strict On

''' <summary>
''' A position (MDI type POSITION): an element with a status ([POSSTATUS]). The MDI import creates a
''' new one for each occurrence and holds it in the tree through a ClassPosStruktur.
''' </summary>
Public Class ClassPosition
    Inherits ClassElement

    Public Property PosStatus As String
End Class
