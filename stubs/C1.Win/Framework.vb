' Stand-in for the C1 framework base types (C1.Framework): the control that the ribbon and the
' status bar stand on. It keeps what is set and draws nothing of its own.
Namespace C1.Framework

    ''' <summary>Which side of an XView follows its container.</summary>
    Public Enum AutoSizeElement
        None = 0
        Width = 1
        Height = 2
        Both = 3
    End Enum

    ''' <summary>Base control of the ribbon and the status bar.</summary>
    Public Class XView
        Inherits System.Windows.Forms.Control

        Public Property AutoSizeElement As AutoSizeElement
    End Class

End Namespace
