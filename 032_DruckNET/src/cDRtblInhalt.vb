''' <summary>
''' Subclass of cBasetblInhalt that adds no members of its own.
''' </summary>
Public Class cDRtblInhalt
    Inherits cBasetblInhalt


End Class
