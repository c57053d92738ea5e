' Example host of 051_QualeviaAllgemeinControls: a window with the number field, as a host form
' holds it. A click into the field opens the number pad; closing the window prints the number.
' Usage: QualeviaAllgemeinControls.Example.exe
Imports System.Windows.Forms

Module Program
    <STAThread>
    Function Main() As Integer
        Dim form As New Form With {.Text = "Menge"}
        Dim box As New Qualevia.Allgemein.Controls.NumericTextBox With {.Left = 20, .Top = 20}
        form.Controls.Add(box)
        Application.Run(form)
        Console.WriteLine("number: " & box.Text)
        Return 0
    End Function
End Module
