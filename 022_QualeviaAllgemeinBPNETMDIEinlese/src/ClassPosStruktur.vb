Option Explicit On
Option Strict On

''' <summary>
''' A node of the item tree that places a position (its Element is a ClassPosition); like an element's
''' node it has its own quantity and factor.
''' </summary>
Public Class ClassPosStruktur
    Inherits ClassEleStruktur
End Class
