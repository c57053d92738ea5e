''' <summary>
''' Text box for numbers with the pop-up number pad frmEingabehilfe: a click into the box opens the
''' pad under it, and the pad's keys edit the text at the caret (digits, the comma once, the sign,
''' back and clear).
''' </summary>
Public Class NumericTextBox
    Inherits System.Windows.Forms.TextBox

    Private WithEvents _Eingabehilfe As frmEingabehilfe

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        MyBase.OnClick(e)
        If _Eingabehilfe Is Nothing OrElse _Eingabehilfe.IsDisposed Then
            _Eingabehilfe = New frmEingabehilfe
            _Eingabehilfe.MyParentControl = Me
        End If
        _Eingabehilfe.Location = Me.PointToScreen(New Point(0, Me.Height))
        If Not _Eingabehilfe.Visible Then _Eingabehilfe.Show(Me.FindForm())
    End Sub

    Private Sub _Eingabehilfe__NumberClicked(ByVal parNumber As String) Handles _Eingabehilfe._NumberClicked
        Me.SelectedText = parNumber
    End Sub

    Private Sub _Eingabehilfe__KommaClicked(ByVal parKomma As String) Handles _Eingabehilfe._KommaClicked
        If Not Me.Text.Contains(parKomma) Then Me.SelectedText = parKomma
    End Sub

    ''' <summary>
    ''' Turns the sign: a leading "-" is taken away or put in front.
    ''' </summary>
    Private Sub _Eingabehilfe__PlusMinusClicked(ByVal parPlusMinus As String) Handles _Eingabehilfe._PlusMinusClicked
        If Me.Text.StartsWith("-") Then
            Me.Text = Me.Text.Substring(1)
        Else
            Me.Text = "-" & Me.Text
        End If
        Me.SelectionStart = Me.Text.Length
    End Sub

    Private Sub _Eingabehilfe__BackClicked() Handles _Eingabehilfe._BackClicked
        If Me.SelectionLength = 0 AndAlso Me.SelectionStart > 0 Then
            Me.SelectionStart -= 1
            Me.SelectionLength = 1
        End If
        Me.SelectedText = ""
    End Sub

    Private Sub _Eingabehilfe__DeleteClicked() Handles _Eingabehilfe._DeleteClicked
        Me.Text = ""
    End Sub

End Class
