''' <summary>
''' Modal dialog offering two radio-button choices, exposed as the NeueSchaetzung flag; OK or Cancel
''' sets DialogResult and closes, and on load the form is passed to TransForm.
''' </summary>
Public Class frmNeuOrVorhanden
    Property NeueSchaetzung As Boolean
        Get
            Return radNeueSchaetzung.Checked
        End Get
        Set(value As Boolean)
            radNeueSchaetzung.Checked = value
            ' Keeps the two buttons opposite, so exactly one is checked after any assignment.
            radVorhandeneSchaetzung.Checked = Not radNeueSchaetzung.Checked
        End Set
    End Property

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmNeuOrVorhanden_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Call TransForm(Me, Nothing)
    End Sub
End Class
