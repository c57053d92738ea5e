''' <summary>
''' Shows a modeless progress bar whose Value property passes straight through to the bar.
''' </summary>
Public Class frmProgress

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

    Private mvarValue As Integer
    Public Property Value As Integer
        Get
            Return mvarValue
        End Get
        Set(NewValue As Integer)
            mvarValue = NewValue
            ' The ProgressBar rejects values outside its Minimum and Maximum, so callers must stay
            ' in that range.
            ProgressBar1.Value = mvarValue
        End Set
    End Property

    Private Sub frmProgress_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call TransForm(Me, Nothing)
    End Sub
End Class
