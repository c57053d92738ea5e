''' <summary>
''' Wraps a label and a progress bar so callers can set the caption and the range, value and style
''' of the progress bar through plain properties. Each property reads or writes the matching control
''' directly and keeps no state of its own.
''' </summary>
Public Class ProgressBarOverlay

    Public Property Caption() As String
        Get
            Return Me.Label1.Text
        End Get
        Set(value As String)
            Me.Label1.Text = value
        End Set
    End Property

    Public Property Maximum() As Integer
        Get
            Return Me.ProgressBar1.Maximum
        End Get
        Set(value As Integer)
            Me.ProgressBar1.Maximum = value
        End Set
    End Property

    Public Property Minimum() As Integer
        Get
            Return Me.ProgressBar1.Minimum
        End Get
        Set(value As Integer)
            Me.ProgressBar1.Minimum = value
        End Set
    End Property

    Public Property Value() As Integer
        Get
            Return Me.ProgressBar1.Value
        End Get
        Set(value As Integer)
            ' The ProgressBar rejects a value outside Minimum to Maximum, so set the range before
            ' the value.
            Me.ProgressBar1.Value = value
        End Set
    End Property

    Public Property Style() As ProgressBarStyle
        Get
            Return Me.ProgressBar1.Style
        End Get
        Set(value As ProgressBarStyle)
            Me.ProgressBar1.Style = value
        End Set
    End Property

End Class
