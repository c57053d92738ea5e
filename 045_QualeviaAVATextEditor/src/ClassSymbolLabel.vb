''' <summary>
''' A fixed 32 by 32 label that can take focus and shows one symbol for selection. SetSymbol shows
''' only the first character of the given string, so that string must not be empty. It also empties
''' Description and registers it with the tooltip at that moment, so setting Description later does
''' not update the tooltip.
''' </summary>
Friend Class ClassSymbolLabel
    Inherits Label

    Private Shared _sz As New System.Drawing.Size(32, 32)

    Public Sub New(ByVal tip As ToolTip, ByVal symbol As String)
        Me.SetSymbol(tip, symbol)
    End Sub
    Public Sub SetSymbol(ByVal tip As ToolTip, ByVal symbol As String)

        Me.SetStyle(ControlStyles.Selectable, True)
        Me.TabStop = True

        Me.AutoSize = False
        Me.Size = _sz
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.TextAlign = Drawing.ContentAlignment.MiddleCenter
        Me.BackColor = SystemColors.Window
        Me.ForeColor = SystemColors.WindowText
        Me.Text = symbol(0).ToString()
        Me.Description = ""

        tip.SetToolTip(Me, Me.Description)
    End Sub
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            _description = value
        End Set
    End Property
    Private _description As String
End Class
