''' <summary>
''' A form that is never shown: its Panel2 is the parent that the viewer's window gets when the host
''' names none, so the viewer window always has one.
''' </summary>
Friend Class ContainerForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents Panel2 As New System.Windows.Forms.Panel With {.Dock = System.Windows.Forms.DockStyle.Fill}

    Public Sub New()
        Controls.Add(Panel2)
    End Sub
End Class
