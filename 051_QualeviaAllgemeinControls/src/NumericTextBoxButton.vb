''' <summary>
''' Key of the number pad frmEingabehilfe. It takes no focus, so a click leaves the caret in the
''' number field that the pad edits.
''' </summary>
Public Class NumericTextBoxButton
    Inherits System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Me.SetStyle(ControlStyles.Selectable, False)
    End Sub

End Class
